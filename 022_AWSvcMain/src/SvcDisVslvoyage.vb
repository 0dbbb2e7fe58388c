' Keeps one row of the SvcOrderDisVslvoyage table in memory as an editable object and moves it to
' and from the database through the server object in G_objService. SetService supplies that
' server, LoadFromDB fills the fields, the property setters track edits through an object status,
' and SaveToDB picks insert, update or nothing from that status. After an insert, SaveToDB runs a
' second statement, built by GetSetIDsString, that ties the new row to a bill key. Failures return
' False and add text to ErrorMessage instead of raising; Option Strict Off allows ClearData's
' string-to-Date assignments.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic


''' <summary>
''' One instance holds one discharge vessel/voyage record; the primary key is -1 while the object
''' has no database row.
''' </summary>
Public Class SvcDisVslvoyage
    Inherits CalvoBex.SysBaseCargo
    ''' <summary>
    ''' Through SetDefaultNew and ClearData, a fresh object starts with ID -1, status OBJ_NEW, empty
    ''' strings and 1900-01-01 dates, so a first SaveToDB inserts.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Call SetDefaultNew()
    End Sub

    ''' <summary>
    ''' The server is stored only when it reports a live connection; on False, G_objService keeps
    ''' whatever it held before.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    ''' <summary>
    ''' Drives SaveToDB: OBJ_NEW inserts, OBJ_UPDATED updates, OBJ_SAVED writes nothing, and any
    ''' other value is an error.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Error text is appended to in LoadFromDB, SaveToDB, Delete and LoadDataFromDB and is not
    ''' cleared by them, so several failures in a row leave joined messages.
    ''' </summary>
    Private strErrorMsg As String

    '---------------------------------------
    '定义具体字段内容
    Private lOrderDisVslvoyageID As Integer
    ''' <summary>
    ''' The port name may stay empty here; CheckPortName fills it from the port number just before a
    ''' save.
    ''' </summary>
    Private strDischargePortNo As String
    Private strDischargePortName As String
    Private strDischargeAgentNo As String
    ''' <summary>
    ''' Date fields are written to SQL as 'yyyy-MM-dd HH:mm:ss', so a cleared date is saved as
    ''' '1900-01-01 00:00:00'.
    ''' </summary>
    Private dtDisArriveDate As Date
    Private dtDisShippingDate As Date
    Private strDisVessleName As String
    Private strDisVoyage As String
    Private dtDesArriveDate As Date
    Private dtDesCanGetDate As Date
    Private dtDesReleaseDate As Date
    ''' <summary>
    ''' Unlike the other fields, this integer is put into the SQL without quotes.
    ''' </summary>
    Private lDesReleaseFlag As Integer
    Private strDesFeeNote As String
    Private strDisVslNote As String
    Private strDisCarrierNo As String

    '============================================
    '对象状态
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Assigning the same status again is a no-op; unlike the data setters, this setter
            ' never calls ChangeObjStatus.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property
    '错误的时候存储错误信息
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property
    '==============================================
    '返回具体的属性,属性方法只能改变本对象的属性状态

    Public Property OrderDisVslvoyageID() As Integer
        Get
            ' The key setter leaves the status alone, so a caller can set the ID and then call
            ' LoadFromDB() with no argument to load that row.
            OrderDisVslvoyageID = lOrderDisVslvoyageID
        End Get
        Set(ByVal Value As Integer)
            '主键值不能修改快速定位
            lOrderDisVslvoyageID = Value
            '不需要更改状态
            '从数据库直接定位过来的
        End Set
    End Property
    Public Property DischargePortNo() As String
        Get
            DischargePortNo = strDischargePortNo
        End Get
        Set(ByVal Value As String)
            ' Each data setter compares first, so assigning an equal value leaves the status
            ' alone; e.g. a loaded object (OBJ_SAVED) given its own port number again stays
            ' OBJ_SAVED and SaveToDB runs no SQL.
            If strDischargePortNo <> Value Then
                strDischargePortNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DischargePortName() As String
        Get
            DischargePortName = strDischargePortName
        End Get
        Set(ByVal Value As String)
            If strDischargePortName <> Value Then
                strDischargePortName = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DischargeAgentNo() As String
        Get
            DischargeAgentNo = strDischargeAgentNo
        End Get
        Set(ByVal Value As String)
            If strDischargeAgentNo <> Value Then
                strDischargeAgentNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DisArriveDate() As Date
        Get
            DisArriveDate = dtDisArriveDate
        End Get
        Set(ByVal Value As Date)
            ' A date that differs only in time of day still counts as a change and marks an
            ' OBJ_SAVED object OBJ_UPDATED.
            If dtDisArriveDate <> Value Then
                dtDisArriveDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DisShippingDate() As Date
        Get
            DisShippingDate = dtDisShippingDate
        End Get
        Set(ByVal Value As Date)
            If dtDisShippingDate <> Value Then
                dtDisShippingDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DisVessleName() As String
        Get
            DisVessleName = strDisVessleName
        End Get
        Set(ByVal Value As String)
            If strDisVessleName <> Value Then
                strDisVessleName = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DisVoyage() As String
        Get
            DisVoyage = strDisVoyage
        End Get
        Set(ByVal Value As String)
            If strDisVoyage <> Value Then
                strDisVoyage = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DesArriveDate() As Date
        Get
            DesArriveDate = dtDesArriveDate
        End Get
        Set(ByVal Value As Date)
            If dtDesArriveDate <> Value Then
                dtDesArriveDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DesCanGetDate() As Date
        Get
            DesCanGetDate = dtDesCanGetDate
        End Get
        Set(ByVal Value As Date)
            If dtDesCanGetDate <> Value Then
                dtDesCanGetDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DesReleaseDate() As Date
        Get
            DesReleaseDate = dtDesReleaseDate
        End Get
        Set(ByVal Value As Date)
            If dtDesReleaseDate <> Value Then
                dtDesReleaseDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DesReleaseFlag() As Integer
        Get
            DesReleaseFlag = lDesReleaseFlag
        End Get
        Set(ByVal Value As Integer)
            If lDesReleaseFlag <> Value Then
                lDesReleaseFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DesFeeNote() As String
        Get
            DesFeeNote = strDesFeeNote
        End Get
        Set(ByVal Value As String)
            If strDesFeeNote <> Value Then
                strDesFeeNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DisVslNote() As String
        Get
            DisVslNote = strDisVslNote
        End Get
        Set(ByVal Value As String)
            If strDisVslNote <> Value Then
                strDisVslNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DisCarrierNo() As String
        Get
            DisCarrierNo = strDisCarrierNo
        End Get
        Set(ByVal Value As String)
            If strDisCarrierNo <> Value Then
                strDisCarrierNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '==============================================
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        '-------------------------------------------------------------------
        'Objective: Load object data from database
        'Input    : Keyword ID
        'Output   : Yes/No; Error Message
        '-------------------------------------------------------------------
        On Error GoTo L1

        ' A negative or omitted key means "use the current ID"; if that is also negative (e.g. -1
        ' after ClearData) nothing is read and the error text is left as it was.
        If lKey < 0 Then lKey = lOrderDisVslvoyageID
        If lKey < 0 Then LoadFromDB = False : Exit Function

        LoadFromDB = False

        ' Only after a row is found is the ID replaced, so the key used for the query and the
        ' stored ID agree.
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                lOrderDisVslvoyageID = lKey
                LoadFromDB = True
            Else
                ' A missing row jumps to L1 as well, so the object is cleared rather than left
                ' with the previous record's values.
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' A successful load makes the in-memory values match the row, so later setters turn this
        ' into OBJ_UPDATED.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_SAVED
        Exit Function
L1:
        ' ClearData resets every field, including port number, name and agent, and sets ID -1 and
        ' OBJ_NEW.
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function
    ''' <summary>
    ''' Turns the object into an unsaved copy of a stored row: the field values stay, the ID becomes
    ''' -1 and the status OBJ_NEW, so the next SaveToDB inserts a new row.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        '-------------------------------------------------------------------
        'Objective: Copy object value from current Data
        'Input    : Keyword ID
        'Output   : Yes/No; Error Message
        '-------------------------------------------------------------------
        If lKey < 0 Then lKey = lOrderDisVslvoyageID
        ' Example: an object loaded with ID 42 and not edited calls CopyFromDB(); the key resolves
        ' to 42, status is OBJ_SAVED, so no reload happens and only ID and status change.
        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lOrderDisVslvoyageID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_SAVED Then
            '主键值相同而且状态正常
            lOrderDisVslvoyageID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEW
            CopyFromDB = True
        Else
            ' For any other key, or if the current record has unsaved edits, the row is read again
            ' first, which throws away those edits.
            If LoadFromDB(lKey) Then
                lOrderDisVslvoyageID = -1
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEW
                CopyFromDB = True
            Else
                CopyFromDB = False
            End If
        End If
    End Function
    ''' <summary>
    ''' lFromType and lBillKey are used only on insert, to link the new row to its bill through
    ''' GetSetIDsString.
    ''' </summary>
    Public Function SaveToDB(ByVal lFromType As Integer, ByVal lBillKey As Integer) As Boolean
        '-------------------------------------------------------------------
        '保存的时候需要明确BillKey 的类型
        '-------------------------------------------------------------------
        On Error GoTo L1

        Dim strSQL As String

        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEW
                    ' Runs before the SQL is built so a port name looked up from the port number
                    ' goes into the statement.
                    Call CheckPortName()
                    '新增数据
                    strSQL = GetInsertSQL()
                    ' The insert statement lists no ID column; the new key comes back from
                    ' DB_GetInsertID and a value of 0 or less is treated as failure.
                    lOrderDisVslvoyageID = G_objService.DB_GetInsertID(strSQL, False)
                    If lOrderDisVslvoyageID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_SAVED
                        SaveToDB = True
                        ' The status is already OBJ_SAVED and the ID set when this link runs, so
                        ' if it fails the method returns False while the object keeps the new ID
                        ' and saved status.
                        If Not G_objService.DB_ExecUpdateSQL(GetSetIDsString(G_objService, lFromType, CalvoBex.SysConst.SvcIDOrderBillConstants.ORDER_BILL_ORDERDISVSLVOYAGE, lBillKey, lOrderDisVslvoyageID), False) Then
                            strErrorMsg = "关联单据错误!"
                            GoTo L1
                        End If
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_UPDATED
                    Call CheckPortName()
                    '更新数据
                    strSQL = GetUpdateSQL
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_SAVED
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' Nothing was edited since the last load or save, so success is returned without
                ' any database call.
                Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_SAVED
                    SaveToDB = True
                ' Reached for OBJ_INITIALIZE or any other status value.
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
        SaveToDB = False
    End Function
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        '-------------------------------------------------------------------
        'Objective: Delete object
        'Input    : KeyID
        'Output   : Yes/No; Error Message
        '-------------------------------------------------------------------
        On Error GoTo L1
        ' Same key rule as LoadFromDB: a negative argument falls back to the current ID, and -1
        ' there means there is nothing to delete.
        If lKey < 0 Then lKey = lOrderDisVslvoyageID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Dim strSQL As String

        Delete = False

        If G_objService.DB_IsConnect Then
            ' The key is any given ID, not only this object's, yet on success this object's own
            ' fields are cleared too.
            strSQL = "Delete SvcOrderDisVslvoyage Where OrderDisVslvoyageID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' After a delete the object no longer has a row, so it becomes OBJ_NEW; ClearData
                ' below also resets the ID to -1.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEW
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
        Call ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function
    ''' <summary>
    ''' Reads the row into the fields without touching ID or status; LoadFromDB sets those after a
    ''' True result.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0

        Dim rsTemp As ADODB.Recordset
        Dim strSQL As String

        strSQL = "Select * From SvcOrderDisVslvoyage Where OrderDisVslvoyageID = " & lKey
        ' Each column is read by name, so a renamed or missing column raises an error and lands in
        ' L0.
        rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' An empty recordset means no row has this key; the fields are left unchanged and False is
        ' returned.
        If rsTemp.EOF Then
            LoadDataFromDB = False
            rsTemp.Close()
            Exit Function
        Else
            LoadDataFromDB = True
            '定义具体库字段内容
            strDischargePortNo = G_objService.SB_MyTrim(rsTemp.Fields("DischargePortNo").Value)
            strDischargePortName = G_objService.SB_MyTrim(rsTemp.Fields("DischargePortName").Value)
            strDischargeAgentNo = G_objService.SB_MyTrim(rsTemp.Fields("DischargeAgentNo").Value)
            dtDisArriveDate = G_objService.DB_MyDate(rsTemp.Fields("DisArriveDate").Value)
            dtDisShippingDate = G_objService.DB_MyDate(rsTemp.Fields("DisShippingDate").Value)
            strDisVessleName = G_objService.SB_MyTrim(rsTemp.Fields("DisVessleName").Value)
            strDisVoyage = G_objService.SB_MyTrim(rsTemp.Fields("DisVoyage").Value)
            dtDesArriveDate = G_objService.DB_MyDate(rsTemp.Fields("DesArriveDate").Value)
            dtDesCanGetDate = G_objService.DB_MyDate(rsTemp.Fields("DesCanGetDate").Value)
            dtDesReleaseDate = G_objService.DB_MyDate(rsTemp.Fields("DesReleaseDate").Value)
            lDesReleaseFlag = G_objService.SB_MyVal(rsTemp.Fields("DesReleaseFlag").Value)
            strDesFeeNote = G_objService.SB_MyTrim(rsTemp.Fields("DesFeeNote").Value)
            strDisVslNote = G_objService.SB_MyTrim(rsTemp.Fields("DisVslNote").Value)
            strDisCarrierNo = G_objService.SB_MyTrim(rsTemp.Fields("DisCarrierNo").Value)
            rsTemp.Close()

            Exit Function
        End If
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
        ' On an error the recordset may be unassigned or already closed, hence both checks before
        ' closing.
        If Not rsTemp Is Nothing AndAlso rsTemp.State <> ADODB.ObjectStateEnum.adStateClosed Then rsTemp.Close()
    End Function
    ''' <summary>
    ''' Builds one UPDATE that rewrites all fourteen data columns from the current fields, whether
    ''' or not each one changed.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strTmp As String
        strTmp = "Update SvcOrderDisVslvoyage Set "
        ' String values pass through SB_FormatSQLString and are wrapped in single quotes; dates
        ' are formatted and quoted; the flag is left bare.
        strTmp = strTmp & "DischargePortNo='" & G_objService.SB_FormatSQLString(strDischargePortNo) & "',"
        strTmp = strTmp & "DischargePortName='" & G_objService.SB_FormatSQLString(strDischargePortName) & "',"
        strTmp = strTmp & "DischargeAgentNo='" & G_objService.SB_FormatSQLString(strDischargeAgentNo) & "',"
        strTmp = strTmp & "DisArriveDate='" & Format(dtDisArriveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTmp = strTmp & "DisShippingDate='" & Format(dtDisShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTmp = strTmp & "DisVessleName='" & G_objService.SB_FormatSQLString(strDisVessleName) & "',"
        strTmp = strTmp & "DisVoyage='" & G_objService.SB_FormatSQLString(strDisVoyage) & "',"
        strTmp = strTmp & "DesArriveDate='" & Format(dtDesArriveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTmp = strTmp & "DesCanGetDate='" & Format(dtDesCanGetDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTmp = strTmp & "DesReleaseDate='" & Format(dtDesReleaseDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTmp = strTmp & "DesReleaseFlag=" & lDesReleaseFlag & ","
        strTmp = strTmp & "DesFeeNote='" & G_objService.SB_FormatSQLString(strDesFeeNote) & "',"
        strTmp = strTmp & "DisVslNote='" & G_objService.SB_FormatSQLString(strDisVslNote) & "',"
        strTmp = strTmp & "DisCarrierNo='" & G_objService.SB_FormatSQLString(strDisCarrierNo) & "'"
        strTmp = strTmp & " Where OrderDisVslvoyageID=" & lOrderDisVslvoyageID

        GetUpdateSQL = strTmp
    End Function
    ''' <summary>
    ''' Column list and value list are in the same order; adding a field means extending both at the
    ''' same position, as well as GetUpdateSQL, LoadDataFromDB and ClearData.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strTmp As String
        strTmp = "Insert Into SvcOrderDisVslvoyage ("
        strTmp = strTmp & "DischargePortNo,"
        strTmp = strTmp & "DischargePortName,"
        strTmp = strTmp & "DischargeAgentNo,"
        strTmp = strTmp & "DisArriveDate,"
        strTmp = strTmp & "DisShippingDate,"
        strTmp = strTmp & "DisVessleName,"
        strTmp = strTmp & "DisVoyage,"
        strTmp = strTmp & "DesArriveDate,"
        strTmp = strTmp & "DesCanGetDate,"
        strTmp = strTmp & "DesReleaseDate,"
        strTmp = strTmp & "DesReleaseFlag,"
        strTmp = strTmp & "DesFeeNote,"
        strTmp = strTmp & "DisVslNote,"
        strTmp = strTmp & "DisCarrierNo"
        strTmp = strTmp & ") Values("
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strDischargePortNo) & "',"
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strDischargePortName) & "',"
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strDischargeAgentNo) & "',"
        strTmp = strTmp & "'" & Format(dtDisArriveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTmp = strTmp & "'" & Format(dtDisShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strDisVessleName) & "',"
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strDisVoyage) & "',"
        strTmp = strTmp & "'" & Format(dtDesArriveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTmp = strTmp & "'" & Format(dtDesCanGetDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTmp = strTmp & "'" & Format(dtDesReleaseDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTmp = strTmp & lDesReleaseFlag & ","
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strDesFeeNote) & "',"
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strDisVslNote) & "',"
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strDisCarrierNo) & "'"
        strTmp = strTmp & ")"
        GetInsertSQL = strTmp
    End Function
    ''' <summary>
    ''' With bCopy True the port number, port name and agent number are kept while everything else,
    ''' including ID and status, is reset.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
        '-------------------------------------------------------------------
        'Objective: Clear data
        'Output   : None
        '-------------------------------------------------------------------
        '定义具体库字段内容
        If Not bCopy Then
            strDischargePortNo = ""
            strDischargeAgentNo = ""
            strDischargePortName = ""
        End If

        ' Clearing always yields an insertable object: status OBJ_NEW and ID -1.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEW

        lOrderDisVslvoyageID = -1

        ' The string is converted to a Date implicitly; this 1900-01-01 value is the marker for an
        ' empty date.
        dtDisArriveDate = "1900-01-01"
        dtDisShippingDate = "1900-01-01"
        strDisVessleName = ""
        strDisVoyage = ""
        dtDesArriveDate = "1900-01-01"
        dtDesCanGetDate = "1900-01-01"
        dtDesReleaseDate = "1900-01-01"
        lDesReleaseFlag = 0
        strDesFeeNote = ""
        strDisVslNote = ""
        strDisCarrierNo = ""
    End Sub
    Private Sub SetDefaultNew()
        '-------------------------------------------------------------------
        'Objective: Set Default New data
        'Input    : None
        'Output   : None
        '-------------------------------------------------------------------
        Call ClearData()
    End Sub
    ''' <summary>
    ''' Only OBJ_SAVED moves to OBJ_UPDATED; a new object stays OBJ_NEW so it is still inserted, and
    ''' OBJ_INITIALIZE is left as it is.
    ''' </summary>
    Private Sub ChangeObjStatus()
        '-------------------------------------------------------------------
        'Objective: Change object status
        'Output   : None
        '-------------------------------------------------------------------
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEW
                'Unchanged
            Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_UPDATED
                'Unchanged

            Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_SAVED
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_UPDATED
            Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_INITIALIZE
                'Unchanged
        End Select
    End Sub

    Private Sub CheckPortName()
        ' The lookup runs only when a port number exists and the name is empty, so a name typed by
        ' the user is never replaced.
        If strDischargePortName = "" And strDischargePortNo <> "" Then
            ' The port name is read through MT_GetFieldContent using the MT_PORT type and the port
            ' number as key.
            strDischargePortName = G_objService.MT_GetFieldContent(CalvoBex.SysConst.MaintainTypeConstants.MT_PORT, strDischargePortNo)
        End If
    End Sub
End Class
