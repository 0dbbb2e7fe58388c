' Holds one row of the SvcOrderShipper table, keyed by OrderShipperID, as in-memory shipper,
' consignee, notifier and agent fields, and moves it to and from the database through
' G_objService, which SetService can install. A state kept in lObjStatus drives persistence:
' ClearData and CopyFromDB leave the object E_New, a successful load or save leaves it
' E_RecordLoaded, and a property setter that really changes a value moves E_RecordLoaded to
' E_RecordChanged through ChangeObjStatus. SaveToDB reads that state to choose between an INSERT,
' an UPDATE or no statement at all. Failures append text to strErrorMsg, which callers read
' through ErrorMessage.
Imports ADODB
Imports CalvoBex
Public Class SvcOrderShipper
    Inherits SysBaseCargo

    ''' <summary>
    ''' Lifecycle state read by SaveToDB to pick insert, update or no-op; the setters update it
    ''' through ChangeObjStatus.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Appended to by the failure paths and never reset in this class, so text from earlier
    ''' failures stays in front of newer messages.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' -1 means the object is not tied to a row; ClearData sets -1, while LoadFromDB and a
    ''' successful insert store the real key.
    ''' </summary>
    Dim lOrderShipperID As Int32
    Dim strConsigneeNo As String
    Dim strShipperNo As String
    Dim strNotifierNo As String
    Dim strShipper As String
    Dim strConsignee As String
    Dim strNotifier As String
    ''' <summary>
    ''' The one numeric column: it is written into SQL without quotes, and ClearData zeroes it even
    ''' when bCopy keeps the text fields.
    ''' </summary>
    Dim lAsignType As Int32
    Dim strBLAgent As String
    Dim strConsigneePerson As String
    Dim strConsigneeTel As String
    Dim strConsigneeTax As String
    Dim strNotifier2 As String
    Dim strShipperPersonNo As String
    Dim strShippertel As String
    Dim strShipperFax As String

    ''' <summary>
    ''' Goes through SetDefaultNew to ClearData, so a new instance starts as E_New with ID -1, empty
    ''' strings and AsignType 0.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        SetDefaultNew()
    End Sub


    ''' <summary>
    ''' Accepts the server only when DB_IsConnect is true; otherwise G_objService keeps its previous
    ''' value and False is returned.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = CType(objSvc, SysServer)
            SetService = True
        Else
            SetService = False
        End If
    End Function


#Region "属性设置读取"

    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            ' Unlike the data setters, this assigns the state directly without ChangeObjStatus, so
            ' a caller can force a state, for example E_RecordChanged, to make SaveToDB issue an
            ' UPDATE.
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
    ''' Changing the key does not change the state; it does become the default key for LoadFromDB,
    ''' CopyFromDB and Delete when they get no argument.
    ''' </summary>
    Public Property OrderShipperID() As Int32
        Get
            OrderShipperID = lOrderShipperID
        End Get
        Set(ByVal Value As Int32)
            lOrderShipperID = Value
        End Set
    End Property

    Public Property ConsigneeNo() As String
        Get
            ConsigneeNo = strConsigneeNo
        End Get
        Set(ByVal Value As String)
            ' This and every setter below write and mark the object changed only when the value
            ' differs, so assigning the same value leaves an E_RecordLoaded object as is and
            ' SaveToDB skips it. VB string comparison treats Nothing and "" as equal here.
            If strConsigneeNo <> Value Then
                strConsigneeNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Shipper() As String
        Get
            Shipper = strShipper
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
            Consignee = strConsignee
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
            Notifier = strNotifier
        End Get
        Set(ByVal Value As String)
            If strNotifier <> Value Then
                strNotifier = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AsignType() As Int32
        Get
            AsignType = lAsignType
        End Get
        Set(ByVal Value As Int32)
            If lAsignType <> Value Then
                lAsignType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BLAgent() As String
        Get
            BLAgent = strBLAgent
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
            ShipperNo = strShipperNo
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
            NotifierNo = strNotifierNo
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
            ConsigneePerson = strConsigneePerson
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
            ConsigneeTel = strConsigneeTel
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
            ConsigneeTax = strConsigneeTax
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
            Notifier2 = strNotifier2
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
            Shippertel = strShippertel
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
            ShipperPersonNo = strShipperPersonNo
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
            ShipperFax = strShipperFax
        End Get
        Set(ByVal Value As String)
            If strShipperFax <> Value Then
                strShipperFax = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


#End Region

    ''' <summary>
    ''' With no argument the current ID is used; if that is -1 too, the function returns False at
    ''' once without touching fields, state or message. For example, a fresh object calling
    ''' LoadFromDB() gets lKey -1, then lOrderShipperID -1, and returns False.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        On Error GoTo L1

        If lKey < 0 Then lKey = lOrderShipperID
        If lKey < 0 Then Return False

        Dim bFlag As Boolean

        bFlag = False
        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB fills the fields but not the key or the state; both are set here, and
            ' only when the row was found.
            If LoadDataFromDB(lKey) Then
                lOrderShipperID = lKey
                bFlag = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1

        End If

        ' Reached only on success, because both failure branches jump to L1.
        lObjStatus = SysConst.SysObjStatusConstants.E_RecordLoaded
        Return bFlag

L1:
        ' A failed load wipes every field and returns the object to E_New with ID -1, so no part
        ' of an earlier row stays behind.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function


    ''' <summary>
    ''' Turns the object into an unsaved duplicate of an existing row: the fields stay, but the ID
    ''' is set to -1 and the state to E_New, so the next SaveToDB inserts a new row.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        Dim bFlag As Boolean

        bFlag = lKey < 0
        If bFlag Then lKey = lOrderShipperID


        bFlag = lKey < 0
        If bFlag Then Return False

        ' Shortcut when the requested row is already loaded and unedited, for example row 15 in
        ' state E_RecordLoaded with CopyFromDB() or CopyFromDB(15). An E_RecordChanged object
        ' misses this branch and is reloaded from the database, which replaces its unsaved edits.
        bFlag = (lKey = lOrderShipperID And lObjStatus = SysConst.SysObjStatusConstants.E_RecordLoaded)
        If bFlag Then
            lOrderShipperID = -1
            lObjStatus = SysConst.SysObjStatusConstants.E_New
            Return True
        End If

        bFlag = LoadFromDB(lKey)
        If bFlag Then
            lOrderShipperID = -1
            lObjStatus = SysConst.SysObjStatusConstants.E_New
            Return True
        Else
            Return False
        End If

    End Function

    'Save into database, also create new record
    Public Function SaveToDB(ByVal lFromType As Int32, ByVal lBillKey As Int32) As Boolean
        Dim strSQL As String
        On Error GoTo L1


        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.E_New

                    strSQL = GetInsertSQL()
                    lOrderShipperID = G_objService.DB_GetInsertID(strSQL, False)
                    ' A positive key returned by DB_GetInsertID is taken as a created row; the key
                    ' and the loaded state are stored before the bill link is written.
                    If lOrderShipperID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.E_RecordLoaded
                        SaveToDB = True
                        If Not G_objService.DB_ExecUpdateSQL(GetSetIDsString(G_objService, lFromType, SysConst.SvcIDOrderBillConstants.E_SOB_ShipperID, lBillKey, lOrderShipperID), False) Then
                            strErrorMsg = "关联单据错误!"
                            GoTo L1
                        End If
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                Case SysConst.SysObjStatusConstants.E_RecordChanged
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.E_RecordLoaded
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If


                Case SysConst.SysObjStatusConstants.E_RecordLoaded
                    SaveToDB = True

                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1

            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Keeps the success paths from falling into the L1 error block below.
        Exit Function

L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    ''' <summary>
    ''' Deletes by an explicit key or, with no argument, the current ID; with neither, it returns
    ''' False with a prompt message and does no error handling.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Int32 = -1) As Boolean
        Dim strSQL As String

        On Error GoTo L1
        If lKey < 0 Then lKey = lOrderShipperID

        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False
        If G_objService.DB_IsConnect Then

            ' lKey is an Int32, so only a plain number is joined into the statement.
            strSQL = "Delete SvcOrderShipper Where OrderShipperID= " & lKey

            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysConst.SysObjStatusConstants.E_New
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

        ' Runs after any successful delete, even one aimed at a different key than the loaded row,
        ' so this object's fields and ID are cleared in either case.
        ClearData()

        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Private helper for LoadFromDB. It returns False with no error text when no row matches,
    ''' closes the recordset on every path, and fills all data fields except the key and the state.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Int32) As Boolean
        Dim rd As Recordset
        On Error GoTo L0
        rd = G_objService.DB_ExecSelectSQL("Select * From SvcOrderShipper Where OrderShipperID = " & lKey, False)
        If rd.EOF Then
            LoadDataFromDB = False
            rd.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If

        ' Text columns pass through SB_MyTrim and AsignType through SB_MyVal then CInt, so each
        ' column maps to exactly one field; a new column needs a line here as well.
        strConsigneeNo = G_objService.SB_MyTrim(rd("ConsigneeNo").Value)
        strShipper = G_objService.SB_MyTrim(rd("Shipper").Value)
        strConsignee = G_objService.SB_MyTrim(rd("Consignee").Value)
        strNotifier = G_objService.SB_MyTrim(rd("Notifier").Value)
        lAsignType = CInt(G_objService.SB_MyVal(rd("AsignType").Value))
        strBLAgent = G_objService.SB_MyTrim(rd("BLAgent").Value)
        strShipperNo = G_objService.SB_MyTrim(rd("ShipperNo").Value)
        strNotifierNo = G_objService.SB_MyTrim(rd("NotifierNo").Value)
        strConsigneePerson = G_objService.SB_MyTrim(rd("ConsigneePerson").Value)
        strConsigneeTel = G_objService.SB_MyTrim(rd("ConsigneeTel").Value)
        strConsigneeTax = G_objService.SB_MyTrim(rd("ConsigneeTax").Value)
        strNotifier2 = G_objService.SB_MyTrim(rd("Notifier2").Value)
        strShipperPersonNo = G_objService.SB_MyTrim(rd("ShipperPersonNo").Value)
        strShippertel = G_objService.SB_MyTrim(rd("Shippertel").Value)
        strShipperFax = G_objService.SB_MyTrim(rd("ShipperFax").Value)
        rd.Close()
        Exit Function

L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
        ' The recordset is closed only if the select got far enough to open it.
        If Not rd Is Nothing AndAlso rd.State = ObjectStateEnum.adStateOpen Then rd.Close()

    End Function


    ''' <summary>
    ''' String columns are wrapped in quotes after SB_FormatSQLString, and AsignType and the key
    ''' stay bare numbers. With AsignType 2 and ID 7 the text holds "AsignType=2," and ends " Where
    ''' OrderShipperID=7", so lOrderShipperID must hold the loaded row's key.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update SvcOrderShipper Set "

        strSQL = strSQL & "ConsigneeNo='" & G_objService.SB_FormatSQLString(strConsigneeNo) & "',"
        strSQL = strSQL & "Shipper='" & G_objService.SB_FormatSQLString(strShipper) & "',"
        strSQL = strSQL & "Consignee='" & G_objService.SB_FormatSQLString(strConsignee) & "',"
        strSQL = strSQL & "Notifier='" & G_objService.SB_FormatSQLString(strNotifier) & "',"
        strSQL = strSQL & "AsignType=" & lAsignType & ","
        strSQL = strSQL & "BLAgent='" & G_objService.SB_FormatSQLString(strBLAgent) & "',"
        strSQL = strSQL & "ShipperNo='" & G_objService.SB_FormatSQLString(strShipperNo) & "',"
        strSQL = strSQL & "NotifierNo='" & G_objService.SB_FormatSQLString(strNotifierNo) & "',"
        strSQL = strSQL & "ConsigneePerson='" & G_objService.SB_FormatSQLString(strConsigneePerson) & "',"
        strSQL = strSQL & "ConsigneeTel='" & G_objService.SB_FormatSQLString(strConsigneeTel) & "',"
        strSQL = strSQL & "ConsigneeTax='" & G_objService.SB_FormatSQLString(strConsigneeTax) & "',"
        strSQL = strSQL & "Notifier2='" & G_objService.SB_FormatSQLString(strNotifier2) & "',"
        strSQL = strSQL & "ShipperPersonNo='" & G_objService.SB_FormatSQLString(strShipperPersonNo) & "',"
        strSQL = strSQL & "Shippertel='" & G_objService.SB_FormatSQLString(strShippertel) & "',"
        strSQL = strSQL & "ShipperFax='" & G_objService.SB_FormatSQLString(strShipperFax) & "'"
        strSQL = strSQL & " Where OrderShipperID=" & lOrderShipperID
        GetUpdateSQL = strSQL

    End Function

    ''' <summary>
    ''' The column list and the value list below must keep the same order and the same 15 entries.
    ''' OrderShipperID is left out because DB_GetInsertID returns the key the database assigns.
    ''' </summary>
    Private Function GetInsertSQL() As String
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
        strSQL = strSQL & "ShipperFax"
        strSQL = strSQL & ") Values("

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConsigneeNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strShipper) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConsignee) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNotifier) & "',"
        strSQL = strSQL & lAsignType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBLAgent) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strShipperNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNotifierNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConsigneePerson) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConsigneeTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConsigneeTax) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNotifier2) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strShipperPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strShippertel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strShipperFax) & "'"
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' bCopy True keeps the text fields but still resets the state to E_New, the ID to -1 and
    ''' AsignType to 0. bCopy is ByRef but is not changed here.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
        If Not bCopy Then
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
        End If
        lObjStatus = SysConst.SysObjStatusConstants.E_New
        lOrderShipperID = -1
        lAsignType = 0
    End Sub

    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Only E_RecordLoaded moves, to E_RecordChanged. A new object stays E_New so it is still
    ''' inserted, a changed one stays changed, and E_Uninit is left alone, so SaveToDB goes on
    ''' rejecting it.
    ''' </summary>
    Private Sub ChangeObjStatus()

        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.E_New
                '没有意义

            Case SysConst.SysObjStatusConstants.E_RecordChanged
                '无需改变状态

            Case SysConst.SysObjStatusConstants.E_RecordLoaded
                lObjStatus = SysConst.SysObjStatusConstants.E_RecordChanged

            Case SysConst.SysObjStatusConstants.E_Uninit
                '没有意义

        End Select

    End Sub

End Class
