' Holds one SvcOrderShipper row in memory and moves it to and from the database through the
' connection stored by SetService. The row carries shipper, consignee and notifier names and
' numbers, contact details, a BL agent and an assignment type. Property setters change a field
' only when the value differs, then call ChangeObjStatus, so an object loaded as ORG becomes MODI
' on its first real edit. SaveToDB reads that status to choose insert, update or nothing.
' LoadFromDB and CopyFromDB fill the fields through LoadDataFromDB, Delete removes the row and
' resets the object through ClearData, and most failure paths append to ErrorMessage.
Imports ADODB
Imports CalvoBex


Public Class SvcOrderShipper
    Inherits SysBaseCargo

    ''' <summary>
    ''' Lifecycle state that SaveToDB reads: NEW means insert, MODI means update, ORG means the
    ''' object matches its row, and any other value is rejected.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Loads and saves never clear this. Most failure paths append to it, so it can hold text from
    ''' several failed calls in a row.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Row key, where -1 means no row. ClearData sets -1, and so does CopyFromDB after copying.
    ''' LoadFromDB and Delete fall back to this value when called without an argument.
    ''' </summary>
    Private lOrderShipperID As Integer
    Private strConsigneeNo As String
    Private strShipperNo As String
    Private strNotifierNo As String
    Private strShipper As String
    Private strConsignee As String
    Private strNotifier As String
    ''' <summary>
    ''' The only numeric data field. It is read through SB_MyVal and written unquoted into SQL, and
    ''' every ClearData call resets it to 0, including the copy case.
    ''' </summary>
    Private lAsignType As Integer
    Private strBLAgent As String
    Private strConsigneePerson As String
    Private strConsigneeTel As String
    Private strConsigneeTax As String
    Private strNotifier2 As String
    Private strShipperPersonNo As String
    Private strShippertel As String
    Private strShipperFax As String
    Private strActShipperNo As String
    Private strActConsigneeNo As String

    ''' <summary>
    ''' Starts as a blank NEW object with ID -1, through SetDefaultNew and ClearData.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Every database method here uses G_objService. It is replaced only when the given service
    ''' reports a live connection, so a False return leaves the earlier service in place.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Assigning here sets the status directly, without ChangeObjStatus. A caller can therefore
    ''' force NEW, MODI or ORG, for example to make SaveToDB insert or skip.
    ''' </summary>
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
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

    ''' <summary>
    ''' Unlike the other setters, this one never changes the status. It only chooses which row
    ''' GetUpdateSQL, Delete and the argument-less loads target.
    ''' </summary>
    Public Property OrderShipperID() As Integer
        Get
            Return lOrderShipperID
        End Get
        Set(ByVal Value As Integer)
            lOrderShipperID = Value
        End Set
    End Property

    ''' <summary>
    ''' All the property setters below follow one pattern: assign and call ChangeObjStatus only when
    ''' the value differs. Writing back the same value keeps an ORG object ORG, so SaveToDB runs no
    ''' update.
    ''' </summary>
    Public Property ConsigneeNo() As String
        Get
            Return strConsigneeNo
        End Get
        Set(ByVal Value As String)
            If strConsigneeNo <> Value Then
                strConsigneeNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Shipper() As String
        Get
            Return strShipper
        End Get
        Set(ByVal Value As String)
            If strShipper <> Value Then
                strShipper = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Consignee() As String
        Get
            Return strConsignee
        End Get
        Set(ByVal Value As String)
            If strConsignee <> Value Then
                strConsignee = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Notifier() As String
        Get
            Return strNotifier
        End Get
        Set(ByVal Value As String)
            If strNotifier <> Value Then
                strNotifier = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AsignType() As Integer
        Get
            Return lAsignType
        End Get
        Set(ByVal Value As Integer)
            If lAsignType <> Value Then
                lAsignType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property BLAgent() As String
        Get
            Return strBLAgent
        End Get
        Set(ByVal Value As String)
            If strBLAgent <> Value Then
                strBLAgent = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ShipperNo() As String
        Get
            Return strShipperNo
        End Get
        Set(ByVal Value As String)
            If strShipperNo <> Value Then
                strShipperNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property NotifierNo() As String
        Get
            Return strNotifierNo
        End Get
        Set(ByVal Value As String)
            If strNotifierNo <> Value Then
                strNotifierNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConsigneePerson() As String
        Get
            Return strConsigneePerson
        End Get
        Set(ByVal Value As String)
            If strConsigneePerson <> Value Then
                strConsigneePerson = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConsigneeTel() As String
        Get
            Return strConsigneeTel
        End Get
        Set(ByVal Value As String)
            If strConsigneeTel <> Value Then
                strConsigneeTel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConsigneeTax() As String
        Get
            Return strConsigneeTax
        End Get
        Set(ByVal Value As String)
            If strConsigneeTax <> Value Then
                strConsigneeTax = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Notifier2() As String
        Get
            Return strNotifier2
        End Get
        Set(ByVal Value As String)
            If strNotifier2 <> Value Then
                strNotifier2 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Shippertel() As String
        Get
            Return strShippertel
        End Get
        Set(ByVal Value As String)
            If strShippertel <> Value Then
                strShippertel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    
    Public Property ShipperPersonNo() As String
        Get
            Return strShipperPersonNo
        End Get
        Set(ByVal Value As String)
            If strShipperPersonNo <> Value Then
                strShipperPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ShipperFax() As String
        Get
            Return strShipperFax
        End Get
        Set(ByVal Value As String)
            If strShipperFax <> Value Then
                strShipperFax = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ActShipperNo() As String
        Get
            Return strActShipperNo
        End Get
        Set(ByVal Value As String)
            If strActShipperNo <> Value Then
                strActShipperNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ActConsigneeNo() As String
        Get
            Return strActConsigneeNo
        End Get
        Set(ByVal Value As String)
            If strActConsigneeNo <> Value Then
                strActConsigneeNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '---------------------------
    '将指定的记录装载入对象
    '参数：如果缺省，则为打开对象时的关键值
    '      否则装载该参数指定的值
    '---------------------------
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        ' A negative argument means "use the current key": after row 42 has been loaded,
        ' LoadFromDB() reloads row 42.
        If lKey < 0 Then
            lKey = lOrderShipperID
        End If


        LoadFromDB = False
        ' For a fresh object the key is still -1. The call then returns False with no database
        ' access, no ClearData and no error text.
        If lKey < 0 Then Exit Function

        If G_objService.DB_IsConnect Then
            ' The key is recorded only when a row is found. A missing row jumps to L1, which
            ' appends ErrorToString.
            If LoadDataFromDB(lKey) = True Then
                lOrderShipperID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' The fields now match the database, so later setter calls move the status to MODI.
        lObjStatus = SysConst.SysObjStatusConstants.SbjStatusORG
        Exit Function

' Any failure wipes the fields and resets the ID to -1 and the status to NEW, so a failed reload
' loses whatever the object held before.
L1:
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function

    ''' <summary>
    ''' Turns the object into a copy of the keyed row, with the fields kept, ID -1 and status NEW,
    ''' so that SaveToDB inserts it as a new row.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then
            lKey = lOrderShipperID
        End If

        CopyFromDB = False
        If lKey < 0 Then Exit Function

        ' When the key is the record already loaded and unchanged, the fields already hold its
        ' data, so no reload is done. The ID becomes -1 as after a reload, and SaveToDB sets it to
        ' the new row's ID.
        If lKey = lOrderShipperID And lObjStatus = SysConst.SysObjStatusConstants.SbjStatusORG Then
            lOrderShipperID = -1
            lObjStatus = SysConst.SysObjStatusConstants.SbjStatusNEW
            Return True
        End If

        ' Other keys, and the current key with unsaved edits, go through a full load. If that load
        ' fails, LoadFromDB's error path leaves the object cleared.
        If Me.LoadFromDB(lKey) Then
            lOrderShipperID = -1
            lObjStatus = SysConst.SysObjStatusConstants.SbjStatusNEW
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If

    End Function


    '---------------------------
    '将对象存入数据库
    '---------------------------
    Public Function SaveToDB(ByVal lFromType As Integer, ByVal lBillKey As Integer) As Boolean
        On Error GoTo L1
        Dim bRes As Boolean
        Dim strSQL As String
        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.SbjStatusNEW
                    strSQL = GetInsertSQL()
                    ' DB_GetInsertID runs the insert and returns the new ID. A value of 0 or below
                    ' is treated as failure.
                    lOrderShipperID = G_objService.DB_GetInsertID(strSQL, False)
                    If lOrderShipperID > 0 Then
                        ' Status and result are set before the follow-up update runs. If that
                        ' update fails, the function returns False while the object already holds
                        ' the new ID as ORG, and a second SaveToDB call takes the ORG branch.
                        lObjStatus = SysConst.SysObjStatusConstants.SbjStatusORG
                        SaveToDB = True
                        If Not G_objService.DB_ExecUpdateSQL(GetSetIDsString(G_objService, lFromType, SysConst.SvcIDOrderBillConstants.SvcIDOrderShipper, lBillKey, lOrderShipperID), False) Then
                            strErrorMsg = "更新数据错误!"
                            GoTo L1
                        End If
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysConst.SysObjStatusConstants.SbjStatusMODI
                    ' The update targets lOrderShipperID, so that field must hold the row's key,
                    ' as it does after LoadFromDB.
                    strSQL = GetUpdateSQL()
                    bRes = G_objService.DB_ExecUpdateSQL(strSQL, False)
                    If bRes Then
                        lObjStatus = SysConst.SysObjStatusConstants.SbjStatusORG
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' Nothing has changed since the load or the last save, so no SQL is run.
                Case SysConst.SysObjStatusConstants.SbjStatusORG
                    SaveToDB = True
                ' Covers SbjStatusNull and any other value.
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

    ''' <summary>
    ''' Deletes by the given key or, when that is negative, by the current ID. On success the object
    ''' is cleared; on failure its fields stay as they were.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        Dim bRes As Boolean

        ' When both keys are negative, the message is assigned rather than appended, and no
        ' database call is made.
        If lKey < 0 Then lKey = lOrderShipperID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect Then
            Dim strSQL As String
            ' For example, key 7 gives "Delete SvcOrderShipper Where OrderShipperID= 7".
            strSQL = "Delete SvcOrderShipper Where OrderShipperID= " & CType(lKey, String)
            bRes = G_objService.DB_ExecUpdateSQL(strSQL, False)
            If bRes Then
                lObjStatus = SysConst.SysObjStatusConstants.SbjStatusNEW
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

        ' Resets the fields, sets the ID to -1 and the status to NEW, so a later SaveToDB would
        ' insert.
        Call ClearData()
        Exit Function

L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False

    End Function

    ''' <summary>
    ''' Reads one row by key into the fields without touching the ID or status, which LoadFromDB
    ''' sets. Returns False when the result is empty or any error occurs.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0

        '装入数据
        Dim odrData As ADODB.Recordset
        Dim strSQL As String
        strSQL = "Select * From SvcOrderShipper Where OrderShipperID = " & CStr(lKey)
        odrData = G_objService.DB_ExecSelectSQL(strSQL, False)

        ' No row exists for the key. The recordset is closed and False returned; the fields keep
        ' their prior values here, and LoadFromDB then clears them.
        If odrData.EOF Then
            odrData.Close()
            LoadDataFromDB = False    ' 失败返回
            Exit Function
        End If

        LoadDataFromDB = True
        ' Each text column passes through SB_MyTrim, and AsignType goes through SB_MyVal before
        ' CInt. The column names must match the table's.
        strConsigneeNo = G_objService.SB_MyTrim(odrData.Fields("ConsigneeNo").Value)
        strShipper = G_objService.SB_MyTrim(odrData.Fields("Shipper").Value)
        strConsignee = G_objService.SB_MyTrim(odrData.Fields("Consignee").Value)
        strNotifier = G_objService.SB_MyTrim(odrData.Fields("Notifier").Value)
        lAsignType = CInt(G_objService.SB_MyVal(odrData.Fields("AsignType").Value))
        strBLAgent = G_objService.SB_MyTrim(odrData.Fields("BLAgent").Value)
        strShipperNo = G_objService.SB_MyTrim(odrData.Fields("ShipperNo").Value)
        strNotifierNo = G_objService.SB_MyTrim(odrData.Fields("NotifierNo").Value)
        strConsigneePerson = G_objService.SB_MyTrim(odrData.Fields("ConsigneePerson").Value)
        strConsigneeTel = G_objService.SB_MyTrim(odrData.Fields("ConsigneeTel").Value)
        strConsigneeTax = G_objService.SB_MyTrim(odrData.Fields("ConsigneeTax").Value)
        strNotifier2 = G_objService.SB_MyTrim(odrData.Fields("Notifier2").Value)
        strShipperPersonNo = G_objService.SB_MyTrim(odrData.Fields("ShipperPersonNo").Value)
        strShippertel = G_objService.SB_MyTrim(odrData.Fields("Shippertel").Value)
        strShipperFax = G_objService.SB_MyTrim(odrData.Fields("ShipperFax").Value)
        strActShipperNo = G_objService.SB_MyTrim(odrData.Fields("ActShipperNo").Value)
        strActConsigneeNo = G_objService.SB_MyTrim(odrData.Fields("ActConsigneeNo").Value)

        odrData.Close()
        Exit Function

' Closes the recordset only if it was assigned and is still open, because the error may come
' before or after the select.
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        If Not odrData Is Nothing Then
            If (odrData.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then odrData.Close()
        End If
        LoadDataFromDB = False

    End Function


    ''' <summary>
    ''' Writes every field back, not only the changed ones. Strings go through SB_FormatSQLString
    ''' inside single quotes, and AsignType goes in as a bare number, so 2 gives "AsignType=2,".
    ''' </summary>
    Private Function GetUpdateSQL() As String
        '生成更新命令
        Dim strSQL As String

        strSQL = "Update SvcOrderShipper Set "
        strSQL = strSQL & "ConsigneeNo='" & G_objService.SB_FormatSQLString(strConsigneeNo) & "',"
        strSQL = strSQL & "Shipper='" & G_objService.SB_FormatSQLString(strShipper) & "',"
        strSQL = strSQL & "Consignee='" & G_objService.SB_FormatSQLString(strConsignee) & "',"
        strSQL = strSQL & "Notifier='" & G_objService.SB_FormatSQLString(strNotifier) & "',"
        strSQL = strSQL & "AsignType=" & CType(lAsignType, String) & ","
        strSQL = strSQL & "BLAgent='" & G_objService.SB_FormatSQLString(strBLAgent) & "',"
        strSQL = strSQL & "ShipperNo='" & G_objService.SB_FormatSQLString(strShipperNo) & "',"
        strSQL = strSQL & "NotifierNo='" & G_objService.SB_FormatSQLString(strNotifierNo) & "',"
        strSQL = strSQL & "ConsigneePerson='" & G_objService.SB_FormatSQLString(strConsigneePerson) & "',"
        strSQL = strSQL & "ConsigneeTel='" & G_objService.SB_FormatSQLString(strConsigneeTel) & "',"
        strSQL = strSQL & "ConsigneeTax='" & G_objService.SB_FormatSQLString(strConsigneeTax) & "',"
        strSQL = strSQL & "Notifier2='" & G_objService.SB_FormatSQLString(strNotifier2) & "',"
        strSQL = strSQL & "ShipperPersonNo='" & G_objService.SB_FormatSQLString(strShipperPersonNo) & "',"
        strSQL = strSQL & "Shippertel='" & G_objService.SB_FormatSQLString(strShippertel) & "',"
        strSQL = strSQL & "ShipperFax='" & G_objService.SB_FormatSQLString(strShipperFax) & "',"
        strSQL = strSQL & "ActShipperNo='" & G_objService.SB_FormatSQLString(strActShipperNo) & "',"
        strSQL = strSQL & "ActConsigneeNo='" & G_objService.SB_FormatSQLString(strActConsigneeNo) & "'"
        strSQL = strSQL & " Where OrderShipperID=" & CType(lOrderShipperID, String)

        GetUpdateSQL = strSQL

    End Function

    ''' <summary>
    ''' The column list and the value list must stay in the same order. OrderShipperID is not
    ''' listed, so the statement never supplies the key; DB_GetInsertID returns it.
    ''' </summary>
    Private Function GetInsertSQL() As String
        '生成新增命令
        Dim strSQL As String

        strSQL = "Insert Into SvcOrderShipper ("
        strSQL = strSQL & "ConsigneeNo,"
        strSQL = strSQL & "Shipper,"
        strSQL = strSQL & "Consignee,"
        strSQL = strSQL & "Notifier,"
        strSQL = strSQL & "AsignType,"
        strSQL = strSQL & "BLAgent,"
        strSQL = strSQL & "ShipperNo,"
        strSQL = strSQL & "NotifierNo,"
        strSQL = strSQL & "ConsigneePerson,"
        strSQL = strSQL & "ConsigneeTel,"
        strSQL = strSQL & "ConsigneeTax,"
        strSQL = strSQL & "Notifier2,"
        strSQL = strSQL & "ShipperPersonNo,"
        strSQL = strSQL & "Shippertel,"
        strSQL = strSQL & "ShipperFax,"
        strSQL = strSQL & "ActShipperNo,"
        strSQL = strSQL & "ActConsigneeNo"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConsigneeNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strShipper) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConsignee) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNotifier) & "',"
        ' AsignType is the only unquoted value.
        strSQL = strSQL & "" & CType(lAsignType, String) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBLAgent) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strShipperNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNotifierNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConsigneePerson) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConsigneeTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConsigneeTax) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNotifier2) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strShipperPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strShippertel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strShipperFax) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strActShipperNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strActConsigneeNo) & "'"
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL

    End Function


    ''' <summary>
    ''' With bCopy True the text fields are kept and only the key, status and AsignType are reset,
    ''' so AsignType goes back to 0 even in a copy.
    ''' </summary>
    Public Overloads Sub ClearData(Optional ByRef bCopy As Boolean = False)
        '清除数据
        If Not bCopy Then
            '清除数据
            strConsigneeNo = ""
            strShipper = ""
            strConsignee = ""
            strNotifier = ""
            strBLAgent = ""
            strShipperNo = ""
            strNotifierNo = ""
            strConsigneePerson = ""
            strConsigneeTel = ""
            strConsigneeTax = ""
            strNotifier2 = ""
            strShipperPersonNo = ""
            strShippertel = ""
            strShipperFax = ""
            strActShipperNo = ""
            strActConsigneeNo = ""
        Else
            ' 什么也不做
        End If
        ' Always runs, so the object becomes a new, unsaved record with no key.
        lObjStatus = SysConst.SysObjStatusConstants.SbjStatusNEW
        lOrderShipperID = -1
        lAsignType = 0
    End Sub

    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Called by setters after a real change, and only ORG moves, to MODI. NEW stays NEW, so an
    ''' object that was never saved is still inserted. MODI stays MODI, and Null stays Null, which
    ''' SaveToDB rejects.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.SbjStatusNEW
                ' 什么也不做
            Case SysConst.SysObjStatusConstants.SbjStatusMODI
                ' 什么也不做
            Case SysConst.SysObjStatusConstants.SbjStatusORG
                lObjStatus = SysConst.SysObjStatusConstants.SbjStatusMODI
            Case SysConst.SysObjStatusConstants.SbjStatusNull
                ' 什么也不做
        End Select
    End Sub
End Class
