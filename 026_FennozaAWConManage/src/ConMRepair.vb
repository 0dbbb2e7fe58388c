' Holds one row of the ConMRepair table in memory and moves it to and from the database through
' the service object G_objService, which is declared outside this class. SQL text is built from
' the fields. LoadFromDB reads a row by key and marks the object Ready. CopyFromDB does the same
' but drops the key and marks it Copy, so that the next SaveToDB inserts a new row. Property
' setters call ChangeObjStatus, which turns status 1 into 2. SaveToDB then chooses insert, update
' or nothing from the status value. Failures return False and add text to strErrorMsg, which
' callers read through ErrorMessage.
Imports ADODB
Public Class ConMRepair
	'对象状态常量
	Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
	'对象出错信息
	Private strErrorMsg As String
	''' <summary>
	''' Primary key of the loaded row. ClearData sets it to -1, which means no row, and CopyFromDB
	''' sets it to -1 as well. LoadFromDB, LoadDataFromDB's caller, GetUpdateSQL and Delete all use
	''' it when no other key is given.
	''' </summary>
	Private lConMRepairID As Integer
   Private lConMConID As Integer
   Private dtMakingDate As Date
   Private strMakingPersonNo As String
   Private lRepairType As Integer
   Private lRepairIdx As Integer
   Private strRepairNote As String
   Private lOverFlag As Integer
   Private dtOverDate As Date
   Private strOverPersonNo As String
   Private strAllNote As String
   Private lOrderBillID As Integer
   Private strContainerCode As String
   Private strPortRegionNo As String
   Private strRepairCompany As String
   Private dtRateDate As Date
   Private strRatePerson As String
   Private dtApprovalDate As Date
   Private strApprovalPerson As String
   Private lApprovalFlag As Integer
   Private dtRepairDate As Date
   Private strRateCode As String
   Private dtInspectionDate As Date
   Private strYardNo As String
   ''' <summary>
   ''' A new object starts with every field at its ClearData default and status 0.
   ''' </summary>
   Public Sub New()
      SetDefaultNew()
   End Sub
   ''' <summary>
   ''' Stores the service only when it already reports a connection; otherwise the current
   ''' G_objService stays in place. Every database method of this class goes through that variable,
   ''' so a connected service must be set before LoadFromDB, SaveToDB or Delete is called.
   ''' </summary>
   Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
      If objSvc.DB_IsConnect Then
         G_objService = objSvc
         Return True
      Else
         Return False
      End If
   End Function
   ''' <summary>
   ''' The setter writes the value directly and does not pass through ChangeObjStatus. Callers can
   ''' therefore force any status, and the status decides which branch SaveToDB takes.
   ''' </summary>
   Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
      Get
         Return lObjStatus
      End Get
      Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
         If lObjStatus <> Value Then
            lObjStatus = Value
         End If
      End Set
   End Property
   '返回对象出错信息
   Public ReadOnly Property ErrorMessage() As String
      Get
         Return strErrorMsg
      End Get
   End Property
   ''' <summary>
   ''' Unlike the other setters, this one does not call ChangeObjStatus, so changing the key does
   ''' not mark the object as edited. It still changes which row GetUpdateSQL and Delete target.
   ''' </summary>
   Public Property ConMRepairID() As Integer
      Get
         Return lConMRepairID
      End Get
      Set(ByVal Value As Integer)
         lConMRepairID = Value
      End Set
   End Property
   ''' <summary>
   ''' Same pattern as every data setter below: the value is compared first, so assigning an equal
   ''' value leaves the status untouched. VB's string &lt;&gt; treats Nothing and "" as equal, so
   ''' swapping one for the other is not a change.
   ''' </summary>
   Public Property ConMConID() As Integer
      Get
         Return lConMConID
      End Get
      Set(ByVal Value As Integer)
         If lConMConID <> Value Then
            lConMConID = Value
            ChangeObjStatus()
         End If
      End Set
   End Property
   Public Property MakingDate() As Date
      Get
         Return dtMakingDate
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
         Return strMakingPersonNo
      End Get
      Set(ByVal Value As String)
         If strMakingPersonNo <> Value Then
            strMakingPersonNo = Value
            ChangeObjStatus()
         End If
      End Set
   End Property
   Public Property RepairType() As Integer
      Get
         Return lRepairType
      End Get
      Set(ByVal Value As Integer)
         If lRepairType <> Value Then
            lRepairType = Value
            ChangeObjStatus()
         End If
      End Set
   End Property
   Public Property RepairIdx() As Integer
      Get
         Return lRepairIdx
      End Get
      Set(ByVal Value As Integer)
         If lRepairIdx <> Value Then
            lRepairIdx = Value
            ChangeObjStatus()
         End If
      End Set
   End Property
   Public Property RepairNote() As String
      Get
         Return strRepairNote
      End Get
      Set(ByVal Value As String)
         If strRepairNote <> Value Then
            strRepairNote = Value
            ChangeObjStatus()
         End If
      End Set
   End Property
   Public Property OverFlag() As Integer
      Get
         Return lOverFlag
      End Get
      Set(ByVal Value As Integer)
         If lOverFlag <> Value Then
            lOverFlag = Value
            ChangeObjStatus()
         End If
      End Set
   End Property
   Public Property OverDate() As Date
      Get
         Return dtOverDate
      End Get
      Set(ByVal Value As Date)
         If dtOverDate <> Value Then
            dtOverDate = Value
            ChangeObjStatus()
         End If
      End Set
   End Property
   Public Property OverPersonNo() As String
      Get
         Return strOverPersonNo
      End Get
      Set(ByVal Value As String)
         If strOverPersonNo <> Value Then
            strOverPersonNo = Value
            ChangeObjStatus()
         End If
      End Set
   End Property
   Public Property AllNote() As String
      Get
         Return strAllNote
      End Get
      Set(ByVal Value As String)
         If strAllNote <> Value Then
            strAllNote = Value
            ChangeObjStatus()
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
            ChangeObjStatus()
         End If
      End Set
   End Property
   Public Property ContainerCode() As String
      Get
         Return strContainerCode
      End Get
      Set(ByVal Value As String)
         If strContainerCode <> Value Then
            strContainerCode = Value
            ChangeObjStatus()
         End If
      End Set
   End Property
   Public Property PortRegionNo() As String
      Get
         Return strPortRegionNo
      End Get
      Set(ByVal Value As String)
         If strPortRegionNo <> Value Then
            strPortRegionNo = Value
            ChangeObjStatus()
         End If
      End Set
   End Property
   Public Property RepairCompany() As String
      Get
         Return strRepairCompany
      End Get
      Set(ByVal Value As String)
         If strRepairCompany <> Value Then
            strRepairCompany = Value
            ChangeObjStatus()
         End If
      End Set
   End Property
   Public Property RateDate() As Date
      Get
         Return dtRateDate
      End Get
      Set(ByVal Value As Date)
         If dtRateDate <> Value Then
            dtRateDate = Value
            ChangeObjStatus()
         End If
      End Set
   End Property
   Public Property RatePerson() As String
      Get
         Return strRatePerson
      End Get
      Set(ByVal Value As String)
         If strRatePerson <> Value Then
            strRatePerson = Value
            ChangeObjStatus()
         End If
      End Set
   End Property
   Public Property ApprovalDate() As Date
      Get
         Return dtApprovalDate
      End Get
      Set(ByVal Value As Date)
         If dtApprovalDate <> Value Then
            dtApprovalDate = Value
            ChangeObjStatus()
         End If
      End Set
   End Property
   Public Property ApprovalPerson() As String
      Get
         Return strApprovalPerson
      End Get
      Set(ByVal Value As String)
         If strApprovalPerson <> Value Then
            strApprovalPerson = Value
            ChangeObjStatus()
         End If
      End Set
   End Property
   Public Property ApprovalFlag() As Integer
      Get
         Return lApprovalFlag
      End Get
      Set(ByVal Value As Integer)
         If lApprovalFlag <> Value Then
            lApprovalFlag = Value
            ChangeObjStatus()
         End If
      End Set
   End Property
   Public Property RepairDate() As Date
      Get
         Return dtRepairDate
      End Get
      Set(ByVal Value As Date)
         If dtRepairDate <> Value Then
            dtRepairDate = Value
            ChangeObjStatus()
         End If
      End Set
   End Property
   Public Property RateCode() As String
      Get
         Return strRateCode
      End Get
      Set(ByVal Value As String)
         If strRateCode <> Value Then
            strRateCode = Value
            ChangeObjStatus()
         End If
      End Set
   End Property
   Public Property InspectionDate() As Date
      Get
         Return dtInspectionDate
      End Get
      Set(ByVal Value As Date)
         If dtInspectionDate <> Value Then
            dtInspectionDate = Value
            ChangeObjStatus()
         End If
      End Set
   End Property
   Public Property YardNo() As String
      Get
         Return strYardNo
      End Get
      Set(ByVal Value As String)
         If strYardNo <> Value Then
            strYardNo = Value
            ChangeObjStatus()
         End If
      End Set
   End Property
   ''' <summary>
   ''' Takes an explicit key or falls back to the current ID. A negative key in both places returns
   ''' False without touching the error text or the fields. Any other failure jumps to L1.
   ''' </summary>
   Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		On Error GoTo L1

      If lKey < 0 Then
         lKey = lConMRepairID
      End If
      If lKey < 0 Then
         Return False
      End If
      Dim bValue As Boolean = False
      ' Only when a connection exists does LoadDataFromDB fill the fields. The key is stored only
      ' after the read succeeds, so a failed read never leaves a new ID next to old data.
      If G_objService.DB_IsConnect() Then
         If LoadDataFromDB(lKey) Then
            lConMRepairID = lKey
            bValue = True
         Else
            GoTo L1
         End If
      Else
         strErrorMsg = "没有数据库联结!"
         GoTo L1
      End If

		' Status is set to Ready only on the success path, because every failure jumps to L1
		' before reaching this point.
		lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Ready
		Return bValue

' Every failure path, including a key with no row, wipes all fields and resets status to 0 through
' ClearData. Err.Description is appended to whatever message is already held; it is empty when the
' jump came from a GoTo rather than a runtime error.
L1:
		ClearData()
		strErrorMsg = strErrorMsg & Err.Description
		Return False
	End Function
   ''' <summary>
   ''' Prepares the object to be saved as a new row with the same field values. For example, an
   ''' object loaded with ID 15 in Ready state: CopyFromDB() uses key 15, skips the database, sets
   ''' ID to -1 and status to Copy. SaveToDB then inserts, stores the new ID and sets status back to
   ''' Ready.
   ''' </summary>
   Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
      If lKey < 0 Then
         lKey = lConMRepairID
      End If
      If lKey < 0 Then
         Return False
      ElseIf lKey = lConMRepairID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Ready Then
         lConMRepairID = -1
         lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Copy
         Return True
      Else
         ' If the reload fails, LoadFromDB has already cleared the object, so the caller gets
         ' False and an empty object.
         If LoadFromDB(lKey) Then
            lConMRepairID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Copy
            Return True
         Else
            Return False
         End If
      End If
   End Function

   ''' <summary>
   ''' The status chooses the action. Copy inserts, Modify updates the row named by the current ID,
   ''' and Ready returns True without writing anything. Any other status, including 0 after
   ''' ClearData, is reported as an error only if it matches none of these three constants.
   ''' </summary>
   Public Function SaveToDB() As Boolean
		On Error GoTo L1

      Dim strSQL As String
      If G_objService.DB_IsConnect() Then
			Select Case lObjStatus
				Case CalvoBex.SysConst.SysObjStatusConstants.Copy
            '-----------------新增方式-------------------
            strSQL = GetInsertSQL()
            ' The ID column is not in GetInsertSQL. The value returned by the service becomes the
            ' new key, and any value of 0 or below is treated as a failed insert.
            lConMRepairID = G_objService.DB_GetInsertID(strSQL, False)
            ' On failure the status stays Copy, so calling SaveToDB again retries the insert. The
            ' ID keeps the returned value until then.
            If lConMRepairID > 0 Then
					lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Ready
               Return True
            Else
               strErrorMsg = "新增数据错误!"
               GoTo L1
            End If

				Case CalvoBex.SysConst.SysObjStatusConstants.Modify
            ' The update's Where clause uses lConMRepairID. A Modify object must therefore hold
            ' the ID of an existing row, as it does after LoadFromDB.
            strSQL = GetUpdateSQL()
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
					lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Ready
               Return True
            Else
               strErrorMsg = "更新数据错误!"
               GoTo L1
            End If

				Case CalvoBex.SysConst.SysObjStatusConstants.Ready
               Return True
				Case Else
               '当前对象状态错误
               '-------------错误信息显示----------------
               strErrorMsg = "当前对象状态错误!"
					GoTo L1
			End Select
		Else
         '没有数据库联结
         '-------------错误信息显示----------------
         strErrorMsg = "没有数据库联结!"
         GoTo L1
		End If

' Reached only through GoTo or a runtime error, since every success path returns first. The status
' is left unchanged so the caller can inspect or retry.
L1:
		strErrorMsg = strErrorMsg & Err.Description
		Return False
	End Function
   ''' <summary>
   ''' Deletes the row with the given key, or with the current ID when none is given. Only when that
   ''' key is the loaded record is the object itself cleared afterwards. Deleting another key leaves
   ''' this object's fields and status as they were.
   ''' </summary>
   Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
      Dim strSQL As String
      On Error GoTo L1
      Dim bRet As Boolean
      If lKey < 0 Then
         lKey = lConMRepairID
      End If
      ' A negative key means nothing to delete, for example after ClearData has set the ID to -1.
      If lKey < 0 Then
         '删除键值没有 
         '-------------错误信息显示----------------
         strErrorMsg = "请输入编号!"
         Return False
      End If
      bRet = False

      If G_objService.DB_IsConnect() Then
        ' The key is an Integer converted with CStr, so the statement always holds a plain number.
        ' Key 42 gives "Delete ConMRepair Where ConMRepairID= 42".
        strSQL = "Delete ConMRepair Where ConMRepairID= " & CStr(lKey)
        If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
          If lKey = lConMRepairID Then lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Copy
          bRet = True
        Else
          strErrorMsg = "删除数据错误!"
          GoTo L1
        End If

        bRet = True
      Else
        '没有数据库联结
        '-------------错误信息显示----------------
        strErrorMsg = "没有数据库联结!"
        GoTo L1

      End If
      Dim bCopy As Boolean = False
      ' The object is cleared only when lKey named the loaded record. The ID ends as -1 and the
      ' status as 0.
      If lKey = lConMRepairID Then ClearData(bCopy)
      Return bRet


L1:
      strErrorMsg = strErrorMsg & Err.Description
      Return False

   End Function
   '----------从数据库读取对象信息-------------
   Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
     ' Fills every field except the key from one row; LoadFromDB stores the key itself after this
     ' returns True.
     On Error GoTo L0
      Dim rsData As Recordset
      Dim strSQL As String

      strSQL = "Select * From ConMRepair Where ConMRepairID = " & CStr(lKey)
      rsData = G_objService.DB_ExecSelectSQL(strSQL, False)
      ' No matching row: the recordset is closed and False returned. LoadFromDB then clears the
      ' whole object.
      If rsData.EOF Then
        rsData.Close()
        Return False
      End If
      ' Each column is read by name and passed through the service helper used for its field type:
      ' SB_MyVal for integer fields, DB_MyDate for dates and SB_MyTrim for strings. Renaming a
      ' column requires changing this list, GetUpdateSQL and GetInsertSQL together.
      lConMConID = G_objService.SB_MyVal(rsData.Fields("ConMConID").Value)
      dtMakingDate = G_objService.DB_MyDate(rsData.Fields("MakingDate").Value)
      strMakingPersonNo = G_objService.SB_MyTrim(rsData.Fields("MakingPersonNo").Value)
      lRepairType = G_objService.SB_MyVal(rsData.Fields("RepairType").Value)
      lRepairIdx = G_objService.SB_MyVal(rsData.Fields("RepairIdx").Value)
      strRepairNote = G_objService.SB_MyTrim(rsData.Fields("RepairNote").Value)
      lOverFlag = G_objService.SB_MyVal(rsData.Fields("OverFlag").Value)
      dtOverDate = G_objService.DB_MyDate(rsData.Fields("OverDate").Value)
      strOverPersonNo = G_objService.SB_MyTrim(rsData.Fields("OverPersonNo").Value)
      strAllNote = G_objService.SB_MyTrim(rsData.Fields("AllNote").Value)
      lOrderBillID = G_objService.SB_MyVal(rsData.Fields("OrderBillID").Value)
      strContainerCode = G_objService.SB_MyTrim(rsData.Fields("ContainerCode").Value)
      strPortRegionNo = G_objService.SB_MyTrim(rsData.Fields("PortRegionNo").Value)
      strRepairCompany = G_objService.SB_MyTrim(rsData.Fields("RepairCompany").Value)
      dtRateDate = G_objService.DB_MyDate(rsData.Fields("RateDate").Value)
      strRatePerson = G_objService.SB_MyTrim(rsData.Fields("RatePerson").Value)
      dtApprovalDate = G_objService.DB_MyDate(rsData.Fields("ApprovalDate").Value)
      strApprovalPerson = G_objService.SB_MyTrim(rsData.Fields("ApprovalPerson").Value)
      lApprovalFlag = G_objService.SB_MyVal(rsData.Fields("ApprovalFlag").Value)
      dtRepairDate = G_objService.DB_MyDate(rsData.Fields("RepairDate").Value)
      strRateCode = G_objService.SB_MyTrim(rsData.Fields("RateCode").Value)
      dtInspectionDate = G_objService.DB_MyDate(rsData.Fields("InspectionDate").Value)
      strYardNo = G_objService.SB_MyTrim(rsData.Fields("YardNo").Value)


      rsData.Close()
      Return True
' Reached only on a runtime error, because the success path returns above. The recordset is closed
' only if it exists and is still open, since the error may occur before or after it was opened.
L0:
      strErrorMsg = strErrorMsg & Err.Description
      If rsData IsNot Nothing AndAlso rsData.State = ObjectStateEnum.adStateOpen Then rsData.Close()
      Return False
   End Function

   '-----------得到更新SQL语句--------------------
   Private Function GetUpdateSQL() As String
      Dim strSQL As String

      ' Writes every column from the fields in a single statement, so fields that were never
      ' edited are written back with their current values as well.
      strSQL = "Update ConMRepair Set "
      ' Integer fields are written unquoted with CStr; for example, lConMConID 7 becomes
      ' "ConMConID=7,". String fields are wrapped in quotes after SB_FormatSQLString.
      strSQL = strSQL & "ConMConID=" & CStr(lConMConID) & ","
      ' MakingDate and OverDate use a date-only format, so any time part is not stored. RateDate,
      ' ApprovalDate, RepairDate and InspectionDate further down keep hours, minutes and seconds.
      strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd") & "',"
      strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(G_objService.SB_MyTrim(strMakingPersonNo)) & "',"
      strSQL = strSQL & "RepairType=" & CStr(lRepairType) & ","
      strSQL = strSQL & "RepairIdx=" & CStr(lRepairIdx) & ","
      strSQL = strSQL & "RepairNote='" & G_objService.SB_FormatSQLString(G_objService.SB_MyTrim(strRepairNote)) & "',"
      strSQL = strSQL & "OverFlag=" & CStr(lOverFlag) & ","
      strSQL = strSQL & "OverDate='" & Format(dtOverDate, "yyyy-MM-dd") & "',"
      strSQL = strSQL & "OverPersonNo='" & G_objService.SB_FormatSQLString(G_objService.SB_MyTrim(strOverPersonNo)) & "',"
      strSQL = strSQL & "AllNote='" & G_objService.SB_FormatSQLString(G_objService.SB_MyTrim(strAllNote)) & "',"
      strSQL = strSQL & "OrderBillID=" & CStr(lOrderBillID) & ","
      strSQL = strSQL & "ContainerCode='" & G_objService.SB_FormatSQLString(G_objService.SB_MyTrim(strContainerCode)) & "',"
      strSQL = strSQL & "PortRegionNo='" & G_objService.SB_FormatSQLString(G_objService.SB_MyTrim(strPortRegionNo)) & "',"
      ' From RepairCompany onward, string fields go to SB_FormatSQLString without SB_MyTrim first,
      ' unlike the fields above. Any change to this must be matched in GetInsertSQL.
      strSQL = strSQL & "RepairCompany='" & G_objService.SB_FormatSQLString(strRepairCompany) & "',"
      strSQL = strSQL & "RateDate='" & Format(dtRateDate, "yyyy-MM-dd HH:mm:ss") & "',"
      strSQL = strSQL & "RatePerson='" & G_objService.SB_FormatSQLString(strRatePerson) & "',"
      strSQL = strSQL & "ApprovalDate='" & Format(dtApprovalDate, "yyyy-MM-dd HH:mm:ss") & "',"
      strSQL = strSQL & "ApprovalPerson='" & G_objService.SB_FormatSQLString(strApprovalPerson) & "',"
      strSQL = strSQL & "ApprovalFlag=" & CStr(lApprovalFlag) & ","
      strSQL = strSQL & "RepairDate='" & Format(dtRepairDate, "yyyy-MM-dd HH:mm:ss") & "',"
      strSQL = strSQL & "RateCode='" & G_objService.SB_FormatSQLString(strRateCode) & "',"
      strSQL = strSQL & "InspectionDate='" & Format(dtInspectionDate, "yyyy-MM-dd HH:mm:ss") & "',"
      strSQL = strSQL & "YardNo='" & G_objService.SB_FormatSQLString(strYardNo) & "'"

      ' The row is chosen by lConMRepairID. With the ID at -1 the statement would match no
      ' existing row, which is why Modify needs a loaded ID.
      strSQL = strSQL & " Where ConMRepairID=" & CStr(lConMRepairID)

      Return strSQL
   End Function

   '-----------得到插入SQL语句--------------------
   Private Function GetInsertSQL() As String
      Dim strSQL As String

      ' The column list and the Values list must stay in the same order with the same count: 23
      ' entries each, without ConMRepairID, which the database supplies and DB_GetInsertID
      ' returns.
      strSQL = "Insert Into ConMRepair ("
      strSQL = strSQL & "ConMConID,"
      strSQL = strSQL & "MakingDate,"
      strSQL = strSQL & "MakingPersonNo,"
      strSQL = strSQL & "RepairType,"
      strSQL = strSQL & "RepairIdx,"
      strSQL = strSQL & "RepairNote,"
      strSQL = strSQL & "OverFlag,"
      strSQL = strSQL & "OverDate,"
      strSQL = strSQL & "OverPersonNo,"
      strSQL = strSQL & "AllNote,"
      strSQL = strSQL & "OrderBillID,"
      strSQL = strSQL & "ContainerCode,"
      strSQL = strSQL & "PortRegionNo,"
      strSQL = strSQL & "RepairCompany,"
      strSQL = strSQL & "RateDate,"
      strSQL = strSQL & "RatePerson,"
      strSQL = strSQL & "ApprovalDate,"
      strSQL = strSQL & "ApprovalPerson,"
      strSQL = strSQL & "ApprovalFlag,"
      strSQL = strSQL & "RepairDate,"
      strSQL = strSQL & "RateCode,"
      strSQL = strSQL & "InspectionDate,"
      strSQL = strSQL & "YardNo"
      strSQL = strSQL & ") Values("

      ' Values follow the column order above and use the same quoting, trimming and date formats
      ' as GetUpdateSQL, so an inserted row and an updated row store the same text for equal
      ' fields.
      strSQL = strSQL & CStr(lConMConID) & ","
      strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd") & "',"
      strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(G_objService.SB_MyTrim(strMakingPersonNo)) & "',"
      strSQL = strSQL & CStr(lRepairType) & ","
      strSQL = strSQL & CStr(lRepairIdx) & ","
      strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(G_objService.SB_MyTrim(strRepairNote)) & "',"
      strSQL = strSQL & CStr(lOverFlag) & ","
      strSQL = strSQL & "'" & Format(dtOverDate, "yyyy-MM-dd") & "',"
      strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(G_objService.SB_MyTrim(strOverPersonNo)) & "',"
      strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(G_objService.SB_MyTrim(strAllNote)) & "',"
      strSQL = strSQL & CStr(lOrderBillID) & ","
      strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(G_objService.SB_MyTrim(strContainerCode)) & "',"
      strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(G_objService.SB_MyTrim(strPortRegionNo)) & "',"
      strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRepairCompany) & "',"
      strSQL = strSQL & "'" & Format(dtRateDate, "yyyy-MM-dd HH:mm:ss") & "',"
      strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRatePerson) & "',"
      strSQL = strSQL & "'" & Format(dtApprovalDate, "yyyy-MM-dd HH:mm:ss") & "',"
      strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strApprovalPerson) & "',"
      strSQL = strSQL & CStr(lApprovalFlag) & ","
      strSQL = strSQL & "'" & Format(dtRepairDate, "yyyy-MM-dd HH:mm:ss") & "',"
      strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRateCode) & "',"
      strSQL = strSQL & "'" & Format(dtInspectionDate, "yyyy-MM-dd HH:mm:ss") & "',"
      strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strYardNo) & "'"
      strSQL = strSQL & ")"

      Return strSQL
   End Function


   '清空或设置对象数值
   Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
      ' Status 0 is left unchanged by ChangeObjStatus. Setting properties on a cleared object
      ' therefore does not move it to another status; only ObjStatus, LoadFromDB or CopyFromDB do.
      lObjStatus = 0
        
      '清空数据
      lConMRepairID = -1
      ' Key fields (ConMRepairID, ConMConID, OrderBillID) default to -1. Type, index and flag
      ' fields default to 0, and strings to "".
      lConMConID = -1
      ' Every date field gets this same fixed default, and it is what SaveToDB writes when a date
      ' was never set.
      dtMakingDate = CDate("1900-01-01")
      strMakingPersonNo = ""
      lRepairType = 0
      lRepairIdx = 0
      strRepairNote = ""
      lOverFlag = 0
      dtOverDate = CDate("1900-01-01")
      strOverPersonNo = ""
      strAllNote = ""
      lOrderBillID = -1
      strContainerCode = ""
      strPortRegionNo = ""
      strRepairCompany = ""
      dtRateDate = CDate("1900-01-01")
      strRatePerson = ""
      dtApprovalDate = CDate("1900-01-01")
      strApprovalPerson = ""
      lApprovalFlag = 0
      dtRepairDate = CDate("1900-01-01")
      strRateCode = ""
      dtInspectionDate = CDate("1900-01-01")
      strYardNo = ""

   End Sub

   '第一次新建对象时候,设置缺省数值
   Private Sub SetDefaultNew()
      ' Kept as the single entry point for new-object defaults, which at present are exactly the
      ' ClearData values.
      ClearData()
      Return
   End Sub
  '增加对象的值都要调用这里
  Private Sub ChangeObjStatus()
     ' Status 1 becomes 2 on the first real field change, and later changes keep it at 2. Statuses
     ' 0, 2 and 3 are left as they are, so the status moves only from 1 to 2. Any value outside 0
     ' to 3 is also left unchanged.
     Select Case lObjStatus
        Case 0
           '------状态没有变化------
        Case 2
           '------已经有编辑过了---
        Case 1
           ' For example, LoadFromDB then RepairType = 5 on an object whose status is 1 gives
           ' status 2. A second edit finds 2 and changes nothing.
           lObjStatus = 2
        Case 3
           '此状态是删除状态
           '-------此时候不可以再编辑---
     End Select
  End Sub
End Class
