' Keeps one SvcMasterBill row in memory and moves it to and from the database, together with the
' three child records for customer, quantity and vessel voyage that the row references by ID.
' SetService must run first: it stores the connected G_objService that loading, saving and
' deleting all go through, and hands it to the three child objects. lObjStatus works as a small
' state machine: ClearData sets ObjNew, a successful LoadFromDB sets ObjLoadFromDB, a changed
' property setter moves ObjLoadFromDB to ObjUpdate, and SaveToDB chooses INSERT, UPDATE or
' child-only saving from that state. Failures return False and append text to ErrorMessage.
Option Strict Off
Option Explicit On
Public Class SvcMasterBill
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Persistence state read by SaveToDB to choose between insert, update and child-only saving;
    ''' changed by ClearData, LoadFromDB, SaveToDB, CopyFromDB, Delete and ChangeObjStatus.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Accumulates error text: the failure paths append ErrorToString() to whatever is already here
    ''' rather than replacing it.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Primary key of the row; -1 after ClearData means the object has no row yet, which the
    ''' Optional lKey defaults of LoadFromDB, CopyFromDB and Delete fall back to.
    ''' </summary>
    Private lMasterBillID As Integer
    Private strMasterFlowCode As String
    Private strMasterCode As String
    Private lMasterType As Integer
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private lMstCustomerID As Integer
    ''' <summary>
    ''' Foreign keys to the child rows; -1 after ClearData, and LoadFromDB only loads a child whose
    ''' ID is above zero.
    ''' </summary>
    Private lMasterQtyID As Integer
    Private lMasterVslvoyID As Integer
    Private lMasterStatus As Integer
    Private strDepartmentNo As String
    Private strSectionNo As String
    Private strMasterNote As String
    Private lMasterInnerType As Integer
    Private lMasterOperateType As Integer
    Private lMstCheckFlag As Integer
    Private dtMstCheckDate As Date
    Private strMstCheckPersonNo As String

    ''' <summary>
    ''' Child objects created with each instance, loaded and saved alongside this row; ClearData
    ''' does not reset them.
    ''' </summary>
    Private objCustomer As New SvcOrderCustomer
    Private objQuantity As New SvcOrderQuantity
    Private objVslvoyage As New SvcOrderVslvoyage

    ''' <summary>
    ''' Runs ClearData through SetDefaultNew, so a new instance starts as ObjNew with MasterBillID =
    ''' -1.
    ''' </summary>
    Public Sub New()
        Call SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Assigns the service only when it reports a live connection, and passes the same service to
    ''' the three child objects so that they use one connection; on False nothing is assigned.
    ''' </summary>
    Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            Call objCustomer.SetService(G_objService)
            Call objQuantity.SetService(G_objService)
            Call Obj_Vslvoyage.SetService(G_objService)
            Return True
        Else
            Return False
        End If
    End Function
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Assigning ObjStatus sets the state directly and bypasses ChangeObjStatus, so a
            ' caller can force insert or update behaviour in SaveToDB.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    Public Property MasterBillID() As Integer
        Get
            Return lMasterBillID
        End Get
        Set(ByVal Value As Integer)
            lMasterBillID = Value
        End Set
    End Property

    Public Property MasterFlowCode() As String
        Get
            Return strMasterFlowCode
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing and "" as equal, so replacing one with the other
            ' is not a change and leaves the status alone.
            If strMasterFlowCode <> Value Then
                strMasterFlowCode = Value
                ' A real change on a loaded object turns it into ObjUpdate, which makes SaveToDB
                ' issue an UPDATE; on a new object it stays ObjNew.
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MasterCode() As String
        Get
            Return strMasterCode
        End Get
        Set(ByVal Value As String)
            If strMasterCode <> Value Then
                strMasterCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MasterType() As Integer
        Get
            Return lMasterType
        End Get
        Set(ByVal Value As Integer)
            If lMasterType <> Value Then
                lMasterType = Value
                Call ChangeObjStatus()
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
                Call ChangeObjStatus()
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
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MstCustomerID() As Integer
        Get
            Return lMstCustomerID
        End Get
        Set(ByVal Value As Integer)
            If lMstCustomerID <> Value Then
                lMstCustomerID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MasterQtyID() As Integer
        Get
            Return lMasterQtyID
        End Get
        Set(ByVal Value As Integer)
            If lMasterQtyID <> Value Then
                lMasterQtyID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MasterVslvoyID() As Integer
        Get
            Return lMasterVslvoyID
        End Get
        Set(ByVal Value As Integer)
            If lMasterVslvoyID <> Value Then
                lMasterVslvoyID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MasterStatus() As Integer
        Get
            Return lMasterStatus
        End Get
        Set(ByVal Value As Integer)
            If lMasterStatus <> Value Then
                lMasterStatus = Value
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

    Public Property SectionNo() As String
        Get
            Return strSectionNo
        End Get
        Set(ByVal Value As String)
            If strSectionNo <> Value Then
                strSectionNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MasterNote() As String
        Get
            Return strMasterNote
        End Get
        Set(ByVal Value As String)
            If strMasterNote <> Value Then
                strMasterNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MasterInnerType() As Integer
        Get
            Return lMasterInnerType
        End Get
        Set(ByVal Value As Integer)
            If lMasterInnerType <> Value Then
                lMasterInnerType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MasterOperateType() As Integer
        Get
            Return lMasterOperateType
        End Get
        Set(ByVal Value As Integer)
            If lMasterOperateType <> Value Then
                lMasterOperateType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MstCheckFlag() As Integer
        Get
            Return lMstCheckFlag
        End Get
        Set(ByVal Value As Integer)
            If lMstCheckFlag <> Value Then
                lMstCheckFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MstCheckDate() As Date
        Get
            Return dtMstCheckDate
        End Get
        Set(ByVal Value As Date)
            If dtMstCheckDate <> Value Then
                dtMstCheckDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MstCheckPersonNo() As String
        Get
            Return strMstCheckPersonNo
        End Get
        Set(ByVal Value As String)
            If strMstCheckPersonNo <> Value Then
                strMstCheckPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the live child object rather than a copy, so edits made through it are saved by the
    ''' next SaveToDB.
    ''' </summary>
    Public ReadOnly Property Obj_Customer() As SvcOrderCustomer
        Get
            Return objCustomer
        End Get
    End Property

    Public ReadOnly Property Obj_Quantity() As SvcOrderQuantity
        Get
            Return objQuantity
        End Get
    End Property

    Public ReadOnly Property Obj_Vslvoyage() As SvcOrderVslvoyage
        Get
            Return objVslvoyage
        End Get
    End Property


    ''' <summary>
    ''' Reads the master row, then loads each child whose stored ID is positive. Example: with
    ''' lMasterBillID = 25 and no argument, lKey becomes 25; if the row has MstCustomerID 7 and
    ''' MasterQtyID -1, only the customer child is loaded.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        If lKey < 0 Then
            lKey = lMasterBillID
        End If
        ' Still negative means the object was cleared and no key was passed; this returns False
        ' without setting an error message.
        If lKey < 0 Then
            Return False
        End If

        LoadFromDB = False

        If G_objService.DB_IsConnect = True Then
            ' LoadDataFromDB writes the fields directly, not through the setters, so the status
            ' does not move to ObjUpdate while loading.
            If LoadDataFromDB(lKey) = True Then

                ' The children's return values are ignored, so a missing child row does not fail
                ' the master load.
                If lMstCustomerID > 0 Then Obj_Customer.LoadFromDB(lMstCustomerID)
                If lMasterQtyID > 0 Then Obj_Quantity.LoadFromDB(lMasterQtyID)
                If lMasterVslvoyID > 0 Then Obj_Vslvoyage.LoadFromDB(lMasterVslvoyID)

                lMasterBillID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' The ObjLoadFromDB state is only reached on the success path; every failure jumps to L1.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjLoadFromDB
        Exit Function
L1:
        ' On failure the fields are reset to the ClearData defaults and the status becomes ObjNew,
        ' so a half-read row is not left behind; the child objects keep their values.
        Call ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Turns a stored row into an unsaved duplicate: the fields stay filled but the key becomes -1
    ''' and the status ObjNew, so the next SaveToDB inserts a new master row.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then
            lKey = lMasterBillID
        End If
        If lKey < 0 Then Return False
        ' Shortcut without a database read when the requested row is the one already loaded and
        ' unchanged. Example: after LoadFromDB(25), CopyFromDB() finds 25 = 25 and ObjLoadFromDB
        ' and only detaches. If the object is ObjUpdate, it reloads row 25 instead, replacing the
        ' in-memory edits.
        If lKey = lMasterBillID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjLoadFromDB Then
            lMasterBillID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjNew
            Return True
        End If
        If LoadFromDB(lKey) = True Then
            lMasterBillID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjNew
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Requires the connection set by SetService; on any failure the fields are kept, so the caller
    ''' can correct them and call again.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        Dim sSQL As String
        If G_objService.DB_IsConnect = True Then
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.ObjNew
                    ' A missing flow code is generated by the service before the insert; a code
                    ' set by the caller is kept.
                    If strMasterFlowCode.Length = 0 Then
                        strMasterFlowCode = G_objService.FL_GenerateFlowNo(131, "")
                    End If
                    ' Children are saved before the master row so that their IDs can be written
                    ' into its foreign-key columns. If a child save returns False, the old ID
                    ' (e.g. -1 after ClearData) is written instead and the insert still goes
                    ' ahead.
                    If Obj_Customer.SaveToDB(-1, 100) = True Then
                        lMstCustomerID = Obj_Customer.OrderCustomerID
                    End If
                    If Obj_Quantity.SaveToDB(-1, 100, 0) = True Then
                        lMasterQtyID = Obj_Quantity.OrderQuantityID
                    End If
                    If Obj_Vslvoyage.SaveToDB(-1, 100) = True Then
                        lMasterVslvoyID = Obj_Vslvoyage.OrderVslvoyageID
                    End If
                    sSQL = GetInsertSQL()
                    ' The new key comes back from the service; a value of zero or below is treated
                    ' as a failed insert.
                    lMasterBillID = G_objService.DB_GetInsertID(sSQL, False)
                    If lMasterBillID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjLoadFromDB
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                Case CalvoBex.SysConst.SysObjStatusConstants.ObjUpdate
                    ' In the update case the children's results are ignored; only the master
                    ' UPDATE decides success.
                    Call Obj_Customer.SaveToDB(-1, 100)
                    Call Obj_Quantity.SaveToDB(-1, 100, 0)
                    Call Obj_Vslvoyage.SaveToDB(-1, 100)

                    sSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(sSQL, False) = True Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjLoadFromDB
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If

                ' An unchanged loaded master row is not rewritten, but the children are still
                ' saved, so edits made only through Obj_Customer, Obj_Quantity or Obj_Vslvoyage
                ' are persisted.
                Case CalvoBex.SysConst.SysObjStatusConstants.ObjLoadFromDB
                    Call Obj_Customer.SaveToDB(-1, 100)
                    Call Obj_Quantity.SaveToDB(-1, 100, 0)
                    Call Obj_Vslvoyage.SaveToDB(-1, 100)

                    SaveToDB = True

                ' Any other state, such as ObjDelete, is refused with a state error message.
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
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Deletes the master row and its three child rows in one batch. The row is read again by key
    ''' first to learn the child IDs, which overwrites this object's fields with that row.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        Dim sSQL As String
        If lKey < 0 Then
            lKey = lMasterBillID
        End If
        ' With no key passed and a cleared object, the method returns at once with a message
        ' asking for an ID.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False

        If G_objService.DB_IsConnect = True Then
            ' If no row has the key, nothing is deleted, no message is set, and the object is
            ' cleared and returns False.
            If LoadDataFromDB(lKey) = True Then

                ' The four statements are joined by line breaks and sent in one call, the child
                ' rows before the master row.
                sSQL = "Delete From SvcOrderCustomer Where OrderCustomerID= " & lMstCustomerID & vbCrLf
                sSQL = sSQL & "Delete From SvcOrderQuantity Where OrderQuantityID= " & lMasterQtyID & vbCrLf
                sSQL = sSQL & "Delete From SvcOrderVslvoyage Where OrderVslvoyageID= " & lMasterVslvoyID & vbCrLf

                sSQL = sSQL & "Delete From SvcMasterBill Where MasterBillID= " & lKey
                If G_objService.DB_ExecUpdateSQL(sSQL, False) = True Then
                    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjNew
                    Delete = True
                Else
                    strErrorMsg = "删除数据错误!"
                    GoTo L1
                End If
                Delete = True
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' After a successful delete the object is reset to a blank ObjNew state; on the L1 path it
        ' keeps the row read above.
        Call ClearData(False)

        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Copies one row into the fields by key and returns False when no row matches; it does not
    ''' change lObjStatus, leaving that to the caller.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim Rs As ADODB.Recordset
        Rs = G_objService.DB_ExecSelectSQL("Select * From SvcMasterBill Where MasterBillID = " & lKey, False)
        ' An empty result closes the recordset and reports False without an error message, which
        ' callers treat as "not found".
        If Rs.EOF = True Then
            LoadDataFromDB = False
            Rs.Close()
            Exit Function
        End If
        LoadDataFromDB = True

        lMasterBillID = G_objService.SB_MyVal(Rs.Fields("MasterBillID").Value)
        strMasterFlowCode = G_objService.SB_MyTrim(Rs.Fields("MasterFlowCode").Value)
        strMasterCode = G_objService.SB_MyTrim(Rs.Fields("MasterCode").Value)
        lMasterType = G_objService.SB_MyVal(Rs.Fields("MasterType").Value)
        dtMakingDate = G_objService.DB_MyDate(Rs.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(Rs.Fields("MakingPersonNo").Value)
        lMstCustomerID = G_objService.SB_MyVal(Rs.Fields("MstCustomerID").Value)
        lMasterQtyID = G_objService.SB_MyVal(Rs.Fields("MasterQtyID").Value)
        lMasterVslvoyID = G_objService.SB_MyVal(Rs.Fields("MasterVslvoyID").Value)
        lMasterStatus = G_objService.SB_MyVal(Rs.Fields("MasterStatus").Value)
        strDepartmentNo = G_objService.SB_MyTrim(Rs.Fields("DepartmentNo").Value)
        strSectionNo = G_objService.SB_MyTrim(Rs.Fields("SectionNo").Value)
        strMasterNote = G_objService.SB_MyTrim(Rs.Fields("MasterNote").Value)
        lMasterInnerType = G_objService.SB_MyVal(Rs.Fields("MasterInnerType").Value)
        lMasterOperateType = G_objService.SB_MyVal(Rs.Fields("MasterOperateType").Value)
        lMstCheckFlag = G_objService.SB_MyVal(Rs.Fields("MstCheckFlag").Value)
        dtMstCheckDate = G_objService.DB_MyDate(Rs.Fields("MstCheckDate").Value)
        strMstCheckPersonNo = G_objService.SB_MyTrim(Rs.Fields("MstCheckPersonNo").Value)
        Rs.Close()

        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' Closes the recordset only if it was opened and is still open, since the error may occur
        ' before or after it exists.
        If Not Rs Is Nothing AndAlso Rs.State <> ADODB.ObjectStateEnum.adStateClosed Then Rs.Close()
        Return False
    End Function

    ''' <summary>
    ''' Builds the UPDATE for all columns but the key: strings pass through SB_FormatSQLString and
    ''' are quoted, integers are written bare, and dates use yyyy-MM-dd HH:mm:ss, so the ClearData
    ''' date 1900-01-01 is sent as '1900-01-01 00:00:00'.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update SvcMasterBill Set "
        strSQL = strSQL & "MasterFlowCode='" & G_objService.SB_FormatSQLString(strMasterFlowCode) & "',"
        strSQL = strSQL & "MasterCode='" & G_objService.SB_FormatSQLString(strMasterCode) & "',"
        strSQL = strSQL & "MasterType=" & lMasterType & ","
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "MstCustomerID=" & lMstCustomerID & ","
        strSQL = strSQL & "MasterQtyID=" & lMasterQtyID & ","
        strSQL = strSQL & "MasterVslvoyID=" & lMasterVslvoyID & ","
        strSQL = strSQL & "MasterStatus=" & lMasterStatus & ","
        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "SectionNo='" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQL = strSQL & "MasterNote='" & G_objService.SB_FormatSQLString(strMasterNote) & "',"
        strSQL = strSQL & "MasterInnerType=" & lMasterInnerType & ","
        strSQL = strSQL & "MasterOperateType=" & lMasterOperateType & ","
        strSQL = strSQL & "MstCheckFlag=" & lMstCheckFlag & ","
        strSQL = strSQL & "MstCheckDate='" & Format(dtMstCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MstCheckPersonNo='" & G_objService.SB_FormatSQLString(strMstCheckPersonNo) & "'"

        ' The WHERE clause uses the in-memory key, so lMasterBillID must hold the loaded row's ID
        ' when SaveToDB runs the update.
        strSQL = strSQL & " Where MasterBillID=" & lMasterBillID
        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' The column list and the value list must keep the same order and count (17 each);
    ''' MasterBillID is omitted because SaveToDB gets it back from DB_GetInsertID.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into SvcMasterBill ("
        strSQL = strSQL & "MasterFlowCode,"
        strSQL = strSQL & "MasterCode,"
        strSQL = strSQL & "MasterType,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "MstCustomerID,"
        strSQL = strSQL & "MasterQtyID,"
        strSQL = strSQL & "MasterVslvoyID,"
        strSQL = strSQL & "MasterStatus,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "SectionNo,"
        strSQL = strSQL & "MasterNote,"
        strSQL = strSQL & "MasterInnerType,"
        strSQL = strSQL & "MasterOperateType,"
        strSQL = strSQL & "MstCheckFlag,"
        strSQL = strSQL & "MstCheckDate,"
        strSQL = strSQL & "MstCheckPersonNo"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMasterFlowCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMasterCode) & "',"
        strSQL = strSQL & "" & lMasterType & ","
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "" & lMstCustomerID & ","
        strSQL = strSQL & "" & lMasterQtyID & ","
        strSQL = strSQL & "" & lMasterVslvoyID & ","
        strSQL = strSQL & "" & lMasterStatus & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMasterNote) & "',"
        strSQL = strSQL & "" & lMasterInnerType & ","
        strSQL = strSQL & "" & lMasterOperateType & ","
        strSQL = strSQL & "" & lMstCheckFlag & ","
        strSQL = strSQL & "'" & Format(dtMstCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMstCheckPersonNo) & "'"
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Resets every field to its "no data" value and the status to ObjNew; bCopy does not affect
    ''' the result.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjNew

        lMasterBillID = -1
        strMasterFlowCode = ""
        strMasterCode = ""
        lMasterType = 0
        ' With Option Strict Off the string is converted to a Date at run time, giving the
        ' 1900-01-01 placeholder that the SQL builders write out as a date.
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""
        ' The -1 child IDs make LoadFromDB skip loading children until real IDs are read.
        lMstCustomerID = -1
        lMasterQtyID = -1
        lMasterVslvoyID = -1
        lMasterStatus = 0
        strDepartmentNo = ""
        strSectionNo = ""
        strMasterNote = ""
        lMasterInnerType = 0
        lMasterOperateType = 0
        lMstCheckFlag = 0
        dtMstCheckDate = "1900-01-01"
        strMstCheckPersonNo = ""

    End Sub

    Private Sub SetDefaultNew()
        Call ClearData(False)
    End Sub

    ''' <summary>
    ''' Only ObjLoadFromDB changes, becoming ObjUpdate; ObjNew stays new so an unsaved object is
    ''' still inserted, and ObjUpdate and ObjDelete keep their state.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.ObjDelete

            Case CalvoBex.SysConst.SysObjStatusConstants.ObjLoadFromDB
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjUpdate

            Case CalvoBex.SysConst.SysObjStatusConstants.ObjNew

            Case CalvoBex.SysConst.SysObjStatusConstants.ObjUpdate

        End Select
    End Sub

End Class
