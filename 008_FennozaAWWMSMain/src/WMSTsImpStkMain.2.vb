' Maps one row of the WMSTsImpStkMain table to an object and loads, copies, saves and deletes it,
' together with a check of the WMSTsImpStkDtl rows that share its ImpStkMainID. All database work
' goes through G_objService, which SetService assigns only when the service reports a connection.
' An object status drives SaveToDB: a new or copied object is in SYS_dsInit and gets inserted, and
' a loaded one is in SYS_dsGetData and is skipped. Each property setter that changes a value moves
' SYS_dsGetData to SYS_dsUpdate, so the next save issues an update. The load, save and delete
' methods report failure by returning False and leaving text in ErrorMessage.
Option Strict Off
Option Explicit On

Public Class WMSTsImpStkMain 
    Inherits CalvoBex.SysBaseCargo
    ''' <summary>
    ''' Decides what SaveToDB does. It is changed by loading, saving, deleting, ClearData,
    ''' ChangeObjStatus and the ObjStatus setter.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Read through ErrorMessage. Most failure paths append to it, so it can still hold text from
    ''' earlier calls until the constructor or MakeDataCheck empties it. ClearData leaves it as it
    ''' is.
    ''' </summary>
    Private strErrorMsg As String 

    ''' <summary>
    ''' -1 marks an object with no stored row. ClearData sets it, and a successful insert replaces
    ''' it with the ID returned by DB_GetInsertID.
    ''' </summary>
    Private lImpStkMainID As Integer
    Private strImpStkMainFlowNo As String
    Private strImpStkMainCode As String
    Private lImpMainType As Integer
    Private strImpMainNote As String
    Private lImpMainStatus As Integer
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private strWareHouseNo As String
    Private strCustomerNo As String
    Private strDepartmentNo As String
    Private lConfirmFlag As Integer
    Private dtConfirmDate As Date
    Private strConfirmPersonNo As String



    ''' <summary>
    ''' Starts as an unsaved object, with SYS_dsInit and cleared fields with ID -1, so a SaveToDB
    ''' right after construction inserts a row.
    ''' </summary>
    Sub New()
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_dsInit
        strErrorMsg = ""

        SetDefaultNew()
    End Sub


    ''' <summary>
    ''' Replaces G_objService only with a connected service. When it returns False, the previous
    ''' service stays in place.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc

            SetService = True
        Else
            SetService = False
        End If
    End Function




    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get

            ObjStatus = lObjStatus

        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)

            ' Assigning the current status does nothing; any other value is taken as is. That lets
            ' a caller force an insert or an update on the next SaveToDB.
            If lObjStatus = Value Then Exit Property 

            lObjStatus = Value 

        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get

            ErrorMessage = strErrorMsg

        End Get
    End Property


    Public Property ImpStkMainID() As Integer
        Get

            ImpStkMainID = lImpStkMainID

        End Get
        Set(ByVal Value As Integer)

            ' Unlike the other setters, this one does not call ChangeObjStatus, so setting only
            ' the ID does not make SaveToDB write. It does change the default key used by
            ' LoadFromDB, CopyFromDB and Delete, and the Where clause of GetUpdateSQL.
            lImpStkMainID = Value

        End Set
    End Property

    Public Property ImpStkMainFlowNo() As String
        Get

            ImpStkMainFlowNo = strImpStkMainFlowNo

        End Get
        Set(ByVal Value As String)

            ' The equality check keeps a loaded object in SYS_dsGetData when an unchanged value is
            ' assigned again. Each setter below follows the same pattern.
            If strImpStkMainFlowNo = Value Then Exit Property

            strImpStkMainFlowNo = Value 

            Call ChangeObjStatus

        End Set
    End Property

    Public Property ImpStkMainCode() As String
        Get

            ImpStkMainCode = strImpStkMainCode

        End Get
        Set(ByVal Value As String)

            If strImpStkMainCode = Value Then Exit Property

            strImpStkMainCode = Value 

            Call ChangeObjStatus

        End Set
    End Property


    Public Property ImpMainType() As Integer
        Get

            ImpMainType = lImpMainType

        End Get
        Set(ByVal Value As Integer)

            If lImpMainType = Value Then Exit Property

            lImpMainType = Value

            Call ChangeObjStatus

        End Set
    End Property


    Public Property ImpMainNote() As String
        Get

            ImpMainNote = strImpMainNote

        End Get
        Set(ByVal Value As String)

            If strImpMainNote = Value Then Exit Property

            strImpMainNote = Value 

            Call ChangeObjStatus

        End Set
    End Property


    Public Property ImpMainStatus() As Integer
        Get

            ImpMainStatus = lImpMainStatus

        End Get
        Set(ByVal Value As Integer)

            If lImpMainStatus = Value Then Exit Property

            lImpMainStatus = Value

            Call ChangeObjStatus

        End Set
    End Property

    Public Property MakingDate() As Date
        Get

            MakingDate = dtMakingDate

        End Get
        Set(ByVal Value As Date)

            If dtMakingDate = Value Then Exit Property

            dtMakingDate = Value 

            Call ChangeObjStatus

        End Set
    End Property


    Public Property MakingPersonNo() As String
        Get

            MakingPersonNo = strMakingPersonNo

        End Get
        Set(ByVal Value As String)

            If strMakingPersonNo = Value Then Exit Property

            strMakingPersonNo = Value 

            Call ChangeObjStatus

        End Set
    End Property


    Public Property WareHouseNo() As String
        Get

            WareHouseNo = strWareHouseNo

        End Get
        Set(ByVal Value As String)

            If strWareHouseNo = Value Then Exit Property

            strWareHouseNo = Value 

            Call ChangeObjStatus

        End Set
    End Property

    Public Property CustomerNo() As String
        Get

            CustomerNo = strCustomerNo

        End Get
        Set(ByVal Value As String)

            If strCustomerNo = Value Then Exit Property

            strCustomerNo = Value 

            Call ChangeObjStatus

        End Set
    End Property


    Public Property DepartmentNo() As String
        Get

            DepartmentNo = strDepartmentNo

        End Get
        Set(ByVal Value As String)

            If strDepartmentNo = Value Then Exit Property

            strDepartmentNo = Value 

            Call ChangeObjStatus

        End Set
    End Property


    Public Property ConfirmFlag() As Integer
        Get

            ConfirmFlag = lConfirmFlag

        End Get
        Set(ByVal Value As Integer)

            If lConfirmFlag = Value Then Exit Property

            lConfirmFlag = Value

            Call ChangeObjStatus

        End Set
    End Property

    Public Property ConfirmDate() As Date
        Get

            ConfirmDate = dtConfirmDate

        End Get
        Set(ByVal Value As Date)

            If dtConfirmDate = Value Then Exit Property

            dtConfirmDate = Value 

            Call ChangeObjStatus

        End Set
    End Property


    Public Property ConfirmPersonNo() As String
        Get

            ConfirmPersonNo = strConfirmPersonNo

        End Get
        Set(ByVal Value As String)

            If strConfirmPersonNo = Value Then Exit Property

            strConfirmPersonNo = Value 

            Call ChangeObjStatus

        End Set
    End Property


    ''' <summary>
    ''' Reads one row into the fields through LoadDataFromDB. With no argument, it reloads the row
    ''' of the current ImpStkMainID.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean


On Error GoTo L1


        If lKey < 0 Then lKey = lImpStkMainID


        ' With the default argument on a cleared object (ID -1), the function returns False
        ' without touching the fields or the error text.
        If lKey < 0 Then Exit Function

        LoadFromDB = False
        ' Without a connection, the error text is set and the failure path below also clears the
        ' fields.
        If G_objService.DB_IsConnect Then
            If Not LoadDataFromDB(lKey) Then GoTo L1

            lImpStkMainID = lKey
            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"

            GoTo L1
        End If

        ' Marking the object as loaded makes a following SaveToDB a no-op until a setter changes a
        ' value.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_dsGetData

        Exit Function
L1:
        ' A failed load resets every field and sets the ID to -1, so the object no longer holds
        ' the data it had before the call.
        ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()

        LoadFromDB = False

    End Function

    ''' <summary>
    ''' Turns a stored row into an unsaved copy, so the next SaveToDB inserts a new row with the
    ''' same values.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        If lKey < 0 Then lKey = lImpStkMainID


        If lKey < 0 Then
            CopyFromDB = False
        ElseIf (lKey = lImpStkMainID) And _
                (lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_dsGetData) Then
            ' When this very row is already loaded, its fields are reused without a second query.
            ' For example, after LoadFromDB(42), calling CopyFromDB() or CopyFromDB(42) keeps the
            ' values but sets the ID to -1 and the status to SYS_dsInit.
            strImpStkMainFlowNo = ""
            lImpStkMainID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_dsInit

            CopyFromDB = True
        Else
            ' Otherwise the row is read afresh. If that read fails, LoadFromDB has already cleared
            ' the fields.
            If LoadFromDB(lKey) Then

                ' The copied flow number is cleared, so SaveToDB generates a new one for the
                ' copy.
                lImpStkMainID = -1
                strImpStkMainFlowNo = ""

                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_dsInit

                CopyFromDB = True
            Else
                CopyFromDB = False
            End If
        End If

    End Function

    ''' <summary>
    ''' Writes the fields according to lObjStatus and leaves the status at SYS_dsGetData on success,
    ''' so two calls in a row write only once.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        Dim strSQL As String


On Error GoTo L2


        If G_objService.DB_IsConnect Then

            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.SYS_dsInit
                    ' A flow number is generated only for an empty one, so a caller-supplied
                    ' number is inserted as is.
                    If strImpStkMainFlowNo.Length = 0 Then
                        strImpStkMainFlowNo = G_objService.FL_GenerateFlowNo(1027, "")
                    End If
                    strSQL = GetInsertSQL

                    ' Only a positive returned ID counts as success. The new ID is what
                    ' GetUpdateSQL later puts in its Where clause.
                    lImpStkMainID = G_objService.DB_GetInsertID(strSQL, False)

                    If lImpStkMainID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_dsGetData
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L2
                    End If


                ' This status is reached through ChangeObjStatus or the ObjStatus setter. The
                ' update targets the row of lImpStkMainID.
                Case CalvoBex.SysConst.SysObjStatusConstants.SYS_dsUpdate
                    strSQL = GetUpdateSQL

                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_dsGetData
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L2
                    End If

                Case CalvoBex.SysConst.SysObjStatusConstants.SYS_dsGetData
                    SaveToDB = True

                ' Any other status, SYS_dsNewData included, is refused.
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

    ''' <summary>
    ''' Removes a header row and its detail rows. It refuses when the stored header has a positive
    ''' ConfirmFlag.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As integer = -1) As Boolean


On Error GoTo L1

        If lKey < 0 Then lKey = lImpStkMainID

        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"

            Exit Function
        End If

        ' The check uses a separate instance, so this object's fields are not overwritten by the
        ' lookup. If that lookup fails, the deletion still goes ahead.
        Dim bMyWMSTsImpStkMain as new WMSTsImpStkMain
        Call bMyWMSTsImpStkMain.SetService(G_objService)
        If bMyWMSTsImpStkMain.LoadFromDB(lKey) Then
            if bMyWMSTsImpStkMain.ConfirmFlag > 0 then
                strErrorMsg = "已经导入完成，不可删除!"
                Delete = false
                exit function
            End If
        End If

        Delete = False
        If G_objService.DB_IsConnect Then

            Dim sMySQL As String
            Dim bMySuccess as boolean

            ' The header row is deleted first, and the detail rows only once that succeeds.
            sMySQL = "Delete From WMSTsImpStkMain Where ImpStkMainID= " & CStr(lKey)
            bMySuccess = g_objService.DB_ExecUpdateSQL(sMySQL, False)
            If bMySuccess = true Then
                sMySQL = "Delete From WMSTsImpStkDtl Where ImpStkMainID= " & CStr(lKey)
                bMySuccess = g_objService.DB_ExecUpdateSQL(sMySQL, False)
                ' The status returns to SYS_dsInit, and the fields are cleared after the End If,
                ' even when lKey named a row other than this object's own.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_dsInit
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

        '清空数据
        ClearData(False)

        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()

        Delete = False

    End Function


    ''' <summary>
    ''' Fills every field from the row whose ImpStkMainID equals lKey. When no row matches, it
    ''' returns False and leaves the fields unchanged.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As integer) As Boolean
        Dim rsMyQuery As ADODB.Recordset


On Error GoTo L0

        '执行SQL:打开表
        rsMyQuery = G_objService.DB_ExecSelectSQL("Select * From WMSTsImpStkMain Where ImpStkMainID = " & CStr(lKey), False)


        If rsMyQuery.EOF Then
            LoadDataFromDB = False
            rsMyQuery.Close()
            Exit Function
        End If

        LoadDataFromDB = True

        ' These column names must match those in GetInsertSQL and GetUpdateSQL for a saved object
        ' to load back with the same values.
        lImpStkMainID = G_objService.SB_MyVal(rsMyQuery.Fields("ImpStkMainID").Value)
        strImpStkMainFlowNo = G_objService.SB_MyTrim(rsMyQuery.Fields("ImpStkMainFlowNo").Value)	
        strImpStkMainCode = G_objService.SB_MyTrim(rsMyQuery.Fields("ImpStkMainCode").Value)	
        lImpMainType = G_objService.SB_MyVal(rsMyQuery.Fields("ImpMainType").Value)	
        strImpMainNote = G_objService.SB_MyTrim(rsMyQuery.Fields("ImpMainNote").Value)	
        lImpMainStatus = G_objService.SB_MyVal(rsMyQuery.Fields("ImpMainStatus").Value)	
        dtMakingDate = G_objService.DB_MyDate(rsMyQuery.Fields("MakingDate").Value)	
        strMakingPersonNo = G_objService.SB_MyTrim(rsMyQuery.Fields("MakingPersonNo").Value)	
        strWareHouseNo = G_objService.SB_MyTrim(rsMyQuery.Fields("WareHouseNo").Value)	
        strCustomerNo = G_objService.SB_MyTrim(rsMyQuery.Fields("CustomerNo").Value)	
        strDepartmentNo = G_objService.SB_MyTrim(rsMyQuery.Fields("DepartmentNo").Value)	
        lConfirmFlag = G_objService.SB_MyVal(rsMyQuery.Fields("ConfirmFlag").Value)	
        dtConfirmDate = G_objService.DB_MyDate(rsMyQuery.Fields("ConfirmDate").Value)	
        strConfirmPersonNo = G_objService.SB_MyTrim(rsMyQuery.Fields("ConfirmPersonNo").Value)	
        rsMyQuery.Close()

        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The recordset is closed only if it is open, since the error may come before or after
        ' DB_ExecSelectSQL returns it.
        If Not rsMyQuery Is Nothing AndAlso rsMyQuery.State = ADODB.ObjectStateEnum.adStateOpen Then rsMyQuery.Close()

        LoadDataFromDB = False

    End Function

    ''' <summary>
    ''' Builds one Update statement that rewrites every column except ImpStkMainID from the current
    ''' fields.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String


        strSQL = "Update WMSTsImpStkMain Set "


        ' Text values pass through SB_FormatSQLString and are wrapped in single quotes; integers
        ' are written bare.
        strSQL = strSQL & "ImpStkMainFlowNo='" & G_objService.SB_FormatSQLString(strImpStkMainFlowNo) & "',"
        strSQL = strSQL & "ImpStkMainCode='" & G_objService.SB_FormatSQLString(strImpStkMainCode) & "',"
        strSQL = strSQL & "ImpMainType=" & CStr(lImpMainType) & ","
        strSQL = strSQL & "ImpMainNote='" & G_objService.SB_FormatSQLString(strImpMainNote) & "',"
        strSQL = strSQL & "ImpMainStatus=" & CStr(lImpMainStatus) & ","
        ' Dates are written as quoted text in the yyyy-MM-dd HH:mm:ss pattern, so the fixed
        ' default date from ClearData is stored as an actual value.
        strSQL = strSQL & "MakingDate='" & CStr(Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss")) & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "WareHouseNo='" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
        strSQL = strSQL & "CustomerNo='" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "ConfirmFlag=" & CStr(lConfirmFlag) & ","
        strSQL = strSQL & "ConfirmDate='" & CStr(Format(dtConfirmDate, "yyyy-MM-dd HH:mm:ss")) & "',"
        strSQL = strSQL & "ConfirmPersonNo='" & G_objService.SB_FormatSQLString(strConfirmPersonNo) & "'"

        ' The key comes from lImpStkMainID, so the object must hold the ID of a stored row by the
        ' time SYS_dsUpdate is saved.
        strSQL = strSQL & " Where ImpStkMainID=" & CStr(lImpStkMainID)

        GetUpdateSQL = strSQL

    End Function

    ''' <summary>
    ''' ImpStkMainID is left out of the column list, and SaveToDB takes the ID that DB_GetInsertID
    ''' returns for the new row.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String


        strSQL = "Insert Into WMSTsImpStkMain ("

        strSQL = strSQL & "ImpStkMainFlowNo,"
        strSQL = strSQL & "ImpStkMainCode,"
        strSQL = strSQL & "ImpMainType,"
        strSQL = strSQL & "ImpMainNote,"
        strSQL = strSQL & "ImpMainStatus,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "WareHouseNo,"
        strSQL = strSQL & "CustomerNo,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "ConfirmFlag,"
        strSQL = strSQL & "ConfirmDate,"
        strSQL = strSQL & "ConfirmPersonNo"

        strSQL = strSQL & ") Values("


        ' Values follow the same order as the column list above, so a new column must be added at
        ' the same position in both lists.
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strImpStkMainFlowNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strImpStkMainCode) & "',"
        strSQL = strSQL & CStr(lImpMainType) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strImpMainNote) & "',"
        strSQL = strSQL & CStr(lImpMainStatus) & ","
        strSQL = strSQL & "'" & CStr(Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss")) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & CStr(lConfirmFlag) & ","
        strSQL = strSQL & "'" & CStr(Format(dtConfirmDate, "yyyy-MM-dd HH:mm:ss")) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConfirmPersonNo) & "'"

        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function


    ''' <summary>
    ''' Resets to the state of a new object: status SYS_dsInit, ID -1, empty text, zero numbers and
    ''' a fixed default date. strErrorMsg is kept.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)


        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_dsInit

        lImpStkMainID = -1
        strImpStkMainFlowNo = ""	
        strImpStkMainCode = ""	
        lImpMainType = 0	
        strImpMainNote = ""	
        lImpMainStatus = 0	
        dtMakingDate = CDate("1900-01-01")	
        strMakingPersonNo = ""	
        strWareHouseNo = ""	
        strCustomerNo = ""	
        strDepartmentNo = ""	
        lConfirmFlag = 0	
        dtConfirmDate = CDate("1900-01-01")	
        strConfirmPersonNo = ""	

    End Sub

    Private Sub SetDefaultNew()
        ClearData(False)

    End Sub

    ''' <summary>
    ''' Called by each setter after a value changes. Only a loaded object moves to SYS_dsUpdate; a
    ''' new one stays in SYS_dsInit, so SaveToDB still inserts it.
    ''' </summary>
    Private Sub ChangeObjStatus()

        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.SYS_dsInit
                '不需改变状态
            Case CalvoBex.SysConst.SysObjStatusConstants.SYS_dsUpdate
                '不需改变状态
            Case CalvoBex.SysConst.SysObjStatusConstants.SYS_dsGetData
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_dsUpdate
            Case CalvoBex.SysConst.SysObjStatusConstants.SYS_dsNewData
                '不需改变状态
        End Select

    End Sub


#Region "--------业务代码---------"
	''' <summary>
	''' Validates the detail rows of one header and records the outcome in the header's
	''' ImpMainStatus column: 1 when every row passes, 0 otherwise.
	''' </summary>
	Public Function MakeDataCheck(ByVal lMyImpStkMainID as Integer) As Boolean
        Dim rsMySource as ADODB.Recordset
        Dim sMySQL as string
        Dim sMyThisError as string

        ' Loading replaces this object's fields with that header. A confirmed header is refused
        ' before any detail row is touched.
        if LoadFromDB(lMyImpStkMainID) = false then return false
        if lConfirmFlag > 0 then 
            strErrorMsg = "已经导入完成，不可操作!"
            Return False

        end if

        ' Four statements joined by semicolons blank out customer, warehouse, item and location
        ' codes that match no record with ValidFlag=1 in the master tables. The loop below then
        ' reports an unknown code the same way as a missing one. For example, a detail row whose
        ' LocationNo is absent from MTLocation ends up with an empty LocationNo, and its message
        ' includes the location label.
        sMySQL = "Update WMSTsImpStkDtl Set CustomerNo='' Where (ImpStkMainID=" & CStr(lMyImpStkMainID) & ") And CustomerNo Not IN(Select ObjectNo From MTObject Where ValidFlag=1)"
        sMySQL = sMySQL & ";Update WMSTsImpStkDtl Set WareHouseNo='' Where (ImpStkMainID=" & CStr(lMyImpStkMainID) & ") And WareHouseNo Not IN(Select ObjectNo From MTObject Where ValidFlag=1)"
        sMySQL = sMySQL & ";Update WMSTsImpStkDtl Set InItemCargoNo='' Where (ImpStkMainID=" & CStr(lMyImpStkMainID) & ") And InItemCargoNo Not IN(Select MaterialNo From MTMaterial Where ValidFlag=1)"
        sMySQL = sMySQL & ";Update WMSTsImpStkDtl Set LocationNo='' Where (ImpStkMainID=" & CStr(lMyImpStkMainID) & ") And LocationNo Not IN(Select LocationNo From MTLocation Where ValidFlag=1)"
        G_objService.DB_ExecUpdateSQL(sMySQL, False)

        ' The error text is emptied here, so only problems found by this check decide the result.
        strErrorMsg = ""
        sMySQL = "Select * From WMSTsImpStkDtl Where ImpStkMainID=" & CStr(lMyImpStkMainID) & " Order By InMainDate,CustomerNo,WareHouseNo,InItemCargoNo,LocationNo"
        rsMySource = G_objService.DB_ExecSelectSQL(sMySQL, False)
        Do Until rsMySource.EOF
            sMyThisError = ""

            ' Each missing value adds its label, with a comma before every label after the first.
            ' A row missing both customer and quantity gets the customer label, a comma, then the
            ' quantity label.
            If G_objService.SB_MyTrim(rsMySource.Fields("CustomerNo").Value).Length = 0 Then sMyThisError = sMyThisError & "委托客户" 
            If G_objService.SB_MyTrim(rsMySource.Fields("WareHouseNo").Value).Length = 0 Then 
                if sMyThisError.Length > 0 then
                    sMyThisError = sMyThisError & ",操作仓库" 
                else
                    sMyThisError = sMyThisError & "操作仓库" 
                end if
            End if
            If G_objService.SB_MyTrim(rsMySource.Fields("InItemCargoNo").Value).Length = 0 Then 
                if sMyThisError.Length > 0 then
                    sMyThisError = sMyThisError & ",品名" 
                else
                    sMyThisError = sMyThisError & "品名" 
                end if

            End if
            If G_objService.SB_MyTrim(rsMySource.Fields("LocationNo").Value).Length = 0 Then 
                if sMyThisError.Length > 0 then
                    sMyThisError = sMyThisError & ",库位" 
                else
                    sMyThisError = sMyThisError & "库位" 
                end if
            End if
            ' A quantity of zero or below counts as missing.
            If G_objService.SB_MyVal(rsMySource.Fields("InItemQty").Value) <=0 Then 
                if sMyThisError.Length > 0 then
                    sMyThisError = sMyThisError & ",数量" 
                else
                    sMyThisError = sMyThisError & "数量" 
                end if
            End if

            ' Any entry date earlier than the cutoff in this line counts as missing.
            If G_objService.DB_MyDate(rsMySource.Fields("InMainDate").Value) < CDate("2000-01-01") Then 
                if sMyThisError.Length > 0 then
                    sMyThisError = sMyThisError & ",入库日期" 
                else
                    sMyThisError = sMyThisError & "入库日期" 
                end if
            End if

            if sMyThisError.Length > 0 then
                ' Each failing row adds one message, prefixed with its CustomerCode and ended by a
                ' <BR> tag, so the collected text shows one row per line when rendered as HTML.
                sMyThisError = "订单号:" & g_objService.SB_MyTrim(rsMySource.Fields("CustomerCode").Value) _
                                & sMyThisError & "不能为空!" 
                strErrorMsg = strErrorMsg & sMyThisError & "<BR>"
            End if

            rsMySource.MoveNext
        Loop

        ' The result is written straight to the table; lImpMainStatus in memory keeps the value
        ' read by LoadFromDB.
        if strErrorMsg.Length = 0 then
            sMySQL = "Update WMSTsImpStkMain Set ImpMainStatus=1 Where ImpStkMainID=" & CStr(lImpStkMainID)
            Return G_objService.DB_ExecUpdateSQL(sMySQL, False)
        End if

        ' Any failing row sets the stored status back to 0, and the per-row messages stay
        ' available through ErrorMessage.
        sMySQL = "Update WMSTsImpStkMain Set ImpMainStatus=0 Where ImpStkMainID=" & CStr(lImpStkMainID)
        G_objService.DB_ExecUpdateSQL(sMySQL, False)
        Return False

    End Function

	Public Function MakeDataImportCancel(ByVal lMyImpStkMainID As Integer) As Boolean

    End Function

    ''' <summary>
    ''' Returns the PalletID for an exact barcode match, or -1 when no pallet has that barcode. When
    ''' several rows match, the first row returned is used.
    ''' </summary>
    Private Function SubGetPalletID(ByVal strPalletBarCode as string) as integer
        Dim sMySQL as string
        Dim rsMySource as ADODB.Recordset

        sMySQL = "Select PalletID From WMSPallet Where PalletBarCode='" & g_objService.SB_FormatSQLString(strPalletBarCode) & "'"
        rsMySource = g_objService.DB_ExecSelectSQL(sMySQL, False)
        if Not rsMySource.EOF Then
            Return g_objService.SB_MyVal(rsMySource.Fields("PalletID").Value)
        Else
            Return -1
        End if

    End Function
#End Region

End Class
