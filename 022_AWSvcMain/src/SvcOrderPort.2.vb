' Holds one SvcOrderPort row and moves it to and from the database through the shared
' G_objService; the row has the loading, delivery and transit ports plus the load and destination
' region codes. SetService must supply a connected service before any load, save or delete,
' because each of those calls G_objService. Property setters mark a loaded object as edited
' through ChangeObjStatus, and the loading and delivery port setters also refresh the stored names
' with a port lookup. SaveToDB picks insert, update or nothing from the object status. An insert
' takes the new key from the database and then runs a statement from GetSetIDsString that ties the
' order bill to it.
Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysConst

Public Class SvcOrderPort
    Inherits SysBaseCargo

    ''' <summary>
    ''' Drives SaveToDB: New inserts, Edit updates, Normal writes nothing, and any other value is
    ''' reported as an error.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants '对象状态
    ''' <summary>
    ''' Errors are appended here and never replaced. Nothing in this class empties it, so text from
    ''' earlier failed calls stays in front of newer messages.
    ''' </summary>
    Private strErrorMsg As String '错误信息

    ''' <summary>
    ''' -1 marks an object with no stored row. LoadFromDB, CopyFromDB and Delete treat any negative
    ''' key as absent.
    ''' </summary>
    Private lOrderPortID As Integer '编号
    Private strLoadingPortNo As String '起运港
    Private strDeliveryPortNo As String '目的港
    Private strCargoSource As String '货源
    Private strDestination As String '目的地
    Private strPortRegion As String '港口分区
    Private strPreCarriage As String '前期运输
    Private strLoadingPortName As String '装港名称
    Private strDeliveryPortName As String '卸港名称
    Private strMiddlePortNo As String '中转港
    Private strMiddlePortName As String '中转港名称
    Private strPortRegionNo As String '卸港地区编号
    Private strLoadProvinceNo As String '装货地省编号
    Private strLoadCityNo As String '装货地市编号
    Private strLoadAreaNo As String '装货地区编号
    Private strDestProvinceNo As String '目的省编号
    Private strDestCityNo As String '目的市编号
    Private strDestAreaNo As String '目的地区编号

    Public Sub New()
        '缺省建构函数
        SetDefaultNew()

    End Sub

    ''' <summary>
    ''' Assigns the service only when it reports a live connection; on False the service that was in
    ''' use before the call is kept.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        '设置服务器对象
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' Setting the status directly bypasses ChangeObjStatus, so callers can force SaveToDB
            ' onto the insert or update path.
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

    Public Property OrderPortID() As Integer
        Get
            Return lOrderPortID
        End Get
        Set(ByVal Value As Integer)

            ' Unlike the other setters this does not call ChangeObjStatus, so changing the key
            ' alone never turns a Normal object into Edit. The Where clause of the next update
            ' uses whatever key is set here.
            lOrderPortID = Value
        End Set
    End Property

    Public Property LoadingPortNo() As String
        Get
            Return strLoadingPortNo
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing and "" as equal, so clearing an already empty
            ' number does nothing and keeps the status.
            If strLoadingPortNo <> Value Then

                strLoadingPortNo = Value
                ' The status changes before the name is refreshed. The name is written straight to
                ' the field, so the LoadingPortName setter and its own check are skipped. Example:
                ' a Normal object given number "A" becomes Edit, and its name becomes whatever
                ' GetPortNameE returns for "A".
                ChangeObjStatus()
                '更新港口名称
                strLoadingPortName = GetPortNameE(strLoadingPortNo)
            End If
        End Set
    End Property

    Public Property DeliveryPortNo() As String
        Get
            Return strDeliveryPortNo
        End Get
        Set(ByVal Value As String)
            If strDeliveryPortNo <> Value Then

                strDeliveryPortNo = Value
                ' Same order as LoadingPortNo: mark the object edited, then replace the delivery
                ' name from the lookup, which overwrites any name set earlier.
                ChangeObjStatus()
                '更新港口名称
                strDeliveryPortName = GetPortNameE(strDeliveryPortNo)
            End If
        End Set
    End Property

    Public Property CargoSource() As String
        Get
            Return strCargoSource
        End Get
        Set(ByVal Value As String)
            If strCargoSource <> Value Then

                strCargoSource = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Destination() As String
        Get
            Return strDestination
        End Get
        Set(ByVal Value As String)
            If strDestination <> Value Then

                strDestination = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PortRegion() As String
        Get
            Return strPortRegion
        End Get
        Set(ByVal Value As String)
            If strPortRegion <> Value Then

                strPortRegion = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PreCarriage() As String
        Get
            Return strPreCarriage
        End Get
        Set(ByVal Value As String)
            If strPreCarriage <> Value Then

                strPreCarriage = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LoadingPortName() As String
        Get
            Return strLoadingPortName
        End Get
        Set(ByVal Value As String)
            ' A name set here is kept by CheckPortName, which only fills empty names.
            If strLoadingPortName <> Value Then

                strLoadingPortName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DeliveryPortName() As String
        Get
            Return strDeliveryPortName
        End Get
        Set(ByVal Value As String)
            If strDeliveryPortName <> Value Then

                strDeliveryPortName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MiddlePortNo() As String
        Get
            Return strMiddlePortNo
        End Get
        Set(ByVal Value As String)
            ' Unlike the loading and delivery numbers, changing this number does not refresh
            ' MiddlePortName. CheckPortName fills that name at save time, and only if it is empty.
            If strMiddlePortNo <> Value Then

                strMiddlePortNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MiddlePortName() As String
        Get
            Return strMiddlePortName
        End Get
        Set(ByVal Value As String)
            If strMiddlePortName <> Value Then

                strMiddlePortName = Value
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

    Public Property LoadProvinceNo() As String
        Get
            Return strLoadProvinceNo
        End Get
        Set(ByVal Value As String)
            If strLoadProvinceNo <> Value Then

                strLoadProvinceNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LoadCityNo() As String
        Get
            Return strLoadCityNo
        End Get
        Set(ByVal Value As String)
            If strLoadCityNo <> Value Then

                strLoadCityNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LoadAreaNo() As String
        Get
            Return strLoadAreaNo
        End Get
        Set(ByVal Value As String)
            If strLoadAreaNo <> Value Then

                strLoadAreaNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DestProvinceNo() As String
        Get
            Return strDestProvinceNo
        End Get
        Set(ByVal Value As String)
            If strDestProvinceNo <> Value Then

                strDestProvinceNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DestCityNo() As String
        Get
            Return strDestCityNo
        End Get
        Set(ByVal Value As String)
            If strDestCityNo <> Value Then

                strDestCityNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DestAreaNo() As String
        Get
            Return strDestAreaNo
        End Get
        Set(ByVal Value As String)
            If strDestAreaNo <> Value Then

                strDestAreaNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads the row for lKey, or for the current key when no key is given. Example: a fresh object
    ''' has key -1, so LoadFromDB() with no argument returns False without touching the error text.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHandler

        If lKey < 0 Then lKey = lOrderPortID

        If lKey < 0 Then
            Return False
        End If

        LoadFromDB = False
        If G_objService.DB_IsConnect() Then
            ' A missing row makes LoadDataFromDB return False. That result is routed to the error
            ' handler, so the object ends cleared rather than half filled.
            If LoadDataFromDB(lKey) = True Then
                lOrderPortID = lKey
                LoadFromDB = True
            Else
                GoTo ErrorHandler
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If

        ' Reached only after a successful read, so a loaded object always starts in Normal and the
        ' next setter change moves it to Edit.
        lObjStatus = SysObjStatusConstants.ObjStat_Normal
        Exit Function

ErrorHandler:
        ' ClearData resets the key to -1 and the status to New. After any failed load, a SaveToDB
        ' call would therefore insert rather than update the old key.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function

    ''' <summary>
    ''' Turns an existing row into unsaved data, so the next SaveToDB inserts it as a new row.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean


        If lKey < 0 Then lKey = lOrderPortID

        If lKey < 0 Then
            Return False
        End If

        ' When the object already holds this row unmodified, the in-memory fields are reused
        ' without a query. An Edit object with the same key goes on to LoadFromDB, which replaces
        ' the unsaved changes with the stored row.
        If lKey = lOrderPortID And lObjStatus = SysObjStatusConstants.ObjStat_Normal Then
            lOrderPortID = -1
            lObjStatus = SysObjStatusConstants.ObjStat_New
            Return True
        End If

        If LoadFromDB(lKey) Then
            lOrderPortID = -1
            lObjStatus = SysObjStatusConstants.ObjStat_New
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' lFromType and lBillKey identify the bill that should point at this port row; they are used
    ''' only on insert.
    ''' </summary>
    Public Function SaveToDB(ByVal lFromType As Integer, ByVal lBillKey As Integer) As Boolean
        '保存到数据库
        On Error GoTo ErrorHandler
        Dim strSQL As String

        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysObjStatusConstants.ObjStat_New  '新增状态
                    ' Names are filled before the SQL is built because GetInsertSQL and
                    ' GetUpdateSQL read the name fields directly.
                    CheckPortName()
                    strSQL = GetInsertSQL()
                    ' The new row's key comes back from DB_GetInsertID. A value of zero or less is
                    ' treated as a failed insert.
                    lOrderPortID = G_objService.DB_GetInsertID(strSQL)
                    If lOrderPortID > 0 Then
                        ' Key and status are set before the linking statement because
                        ' GetSetIDsString takes lOrderPortID as the ID to store on the bill, under
                        ' ordIDPort.
                        lObjStatus = SysObjStatusConstants.ObjStat_Normal
                        SaveToDB = True

                        '通知单重新编号
                        If Not G_objService.DB_ExecUpdateSQL(GetSetIDsString(G_objService, lFromType, SvcIDOrderBillConstants.ordIDPort, lBillKey, lOrderPortID)) Then
                            ' When this branch runs, the row has already been inserted and the
                            ' object keeps its new key and Normal status, yet the call returns
                            ' False.
                            strErrorMsg = "关联单据错误!"
                            GoTo ErrorHandler
                        End If

                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandler
                    End If

                Case SysObjStatusConstants.ObjStat_Edit '更新状态'
                    CheckPortName()
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL) Then
                        lObjStatus = SysObjStatusConstants.ObjStat_Normal
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandler
                    End If

                Case SysObjStatusConstants.ObjStat_Normal '正常状态'
                    ' Nothing has changed since the last load or save, so no statement runs and
                    ' the call succeeds.
                    SaveToDB = True '不需要更新
                Case Else
                    ' Reached for NotLoad and for any other status value.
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
    ''' Deletes the row for lKey, or for the current key when no key is given. Unlike LoadFromDB, a
    ''' missing key here also sets an error message.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHandler
        Dim strSQL As String

        If lKey < 0 Then lKey = lOrderPortID

        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False

        If G_objService.DB_IsConnect Then
            ' The key is an Integer, so concatenating it adds only digits and a sign to the
            ' statement.
            strSQL = "Delete SvcOrderPort Where OrderPortID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL) Then
                ' On success the object is New and is then cleared by ClearData below, so a later
                ' SaveToDB inserts rather than updates the deleted key.
                lObjStatus = SysObjStatusConstants.ObjStat_New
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

        ' ClearData runs even when lKey named a different row from the one held, so this object's
        ' fields are emptied either way.
        ClearData()
        Exit Function

ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function

    ''' <summary>
    ''' Fills every field from the first matching record. The key and status are left for the
    ''' caller, LoadFromDB, to set.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        '装入数据
        On Error GoTo ErrorHandler
        Dim adoRcd As Recordset
        Dim strSQL As String

        strSQL = "Select * From SvcOrderPort Where OrderPortID = " & lKey
        adoRcd = G_objService.DB_ExecSelectSQL(strSQL)

        ' An empty result means no row has this key; the recordset is closed before returning
        ' False.
        If adoRcd.EOF Then
            LoadDataFromDB = False
            adoRcd.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If

        ' Each column is read by name, so every listed column must exist in SvcOrderPort, or the
        ' read jumps to the error handler. Each value passes through SB_MyTrim before it is
        ' stored.
        strLoadingPortNo = G_objService.SB_MyTrim(adoRcd.Fields("LoadingPortNo").Value)
        strDeliveryPortNo = G_objService.SB_MyTrim(adoRcd.Fields("DeliveryPortNo").Value)
        strCargoSource = G_objService.SB_MyTrim(adoRcd.Fields("CargoSource").Value)
        strDestination = G_objService.SB_MyTrim(adoRcd.Fields("Destination").Value)
        strPortRegion = G_objService.SB_MyTrim(adoRcd.Fields("PortRegion").Value)
        strPreCarriage = G_objService.SB_MyTrim(adoRcd.Fields("PreCarriage").Value)
        strLoadingPortName = G_objService.SB_MyTrim(adoRcd.Fields("LoadingPortName").Value)
        strDeliveryPortName = G_objService.SB_MyTrim(adoRcd.Fields("DeliveryPortName").Value)
        strMiddlePortNo = G_objService.SB_MyTrim(adoRcd.Fields("MiddlePortNo").Value)
        strMiddlePortName = G_objService.SB_MyTrim(adoRcd.Fields("MiddlePortName").Value)
        strPortRegionNo = G_objService.SB_MyTrim(adoRcd.Fields("PortRegionNo").Value)
        strLoadProvinceNo = G_objService.SB_MyTrim(adoRcd.Fields("LoadProvinceNo").Value)
        strLoadCityNo = G_objService.SB_MyTrim(adoRcd.Fields("LoadCityNo").Value)
        strLoadAreaNo = G_objService.SB_MyTrim(adoRcd.Fields("LoadAreaNo").Value)
        strDestProvinceNo = G_objService.SB_MyTrim(adoRcd.Fields("DestProvinceNo").Value)
        strDestCityNo = G_objService.SB_MyTrim(adoRcd.Fields("DestCityNo").Value)
        strDestAreaNo = G_objService.SB_MyTrim(adoRcd.Fields("DestAreaNo").Value)
        adoRcd.Close()

        Exit Function

ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The recordset is closed only if it was obtained and is still open, because the error can
        ' come before or after the query.
        If Not adoRcd Is Nothing AndAlso adoRcd.State = ObjectStateEnum.adStateOpen Then adoRcd.Close()
        Return False

    End Function

    ''' <summary>
    ''' Writes all 17 columns every time, not just the changed ones. Each value goes through
    ''' SB_FormatSQLString and is wrapped in single quotes.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        GetUpdateSQL = "Update SvcOrderPort Set "

        GetUpdateSQL = GetUpdateSQL & "LoadingPortNo='" & G_objService.SB_FormatSQLString(strLoadingPortNo) & "',"
        GetUpdateSQL = GetUpdateSQL & "DeliveryPortNo='" & G_objService.SB_FormatSQLString(strDeliveryPortNo) & "',"
        GetUpdateSQL = GetUpdateSQL & "CargoSource='" & G_objService.SB_FormatSQLString(strCargoSource) & "',"
        GetUpdateSQL = GetUpdateSQL & "Destination='" & G_objService.SB_FormatSQLString(strDestination) & "',"
        GetUpdateSQL = GetUpdateSQL & "PortRegion='" & G_objService.SB_FormatSQLString(strPortRegion) & "',"
        GetUpdateSQL = GetUpdateSQL & "PreCarriage='" & G_objService.SB_FormatSQLString(strPreCarriage) & "',"
        GetUpdateSQL = GetUpdateSQL & "LoadingPortName='" & G_objService.SB_FormatSQLString(strLoadingPortName) & "',"
        GetUpdateSQL = GetUpdateSQL & "DeliveryPortName='" & G_objService.SB_FormatSQLString(strDeliveryPortName) & "',"
        GetUpdateSQL = GetUpdateSQL & "MiddlePortNo='" & G_objService.SB_FormatSQLString(strMiddlePortNo) & "',"
        GetUpdateSQL = GetUpdateSQL & "MiddlePortName='" & G_objService.SB_FormatSQLString(strMiddlePortName) & "',"
        GetUpdateSQL = GetUpdateSQL & "PortRegionNo='" & G_objService.SB_FormatSQLString(strPortRegionNo) & "',"
        GetUpdateSQL = GetUpdateSQL & "LoadProvinceNo='" & G_objService.SB_FormatSQLString(strLoadProvinceNo) & "',"
        GetUpdateSQL = GetUpdateSQL & "LoadCityNo='" & G_objService.SB_FormatSQLString(strLoadCityNo) & "',"
        GetUpdateSQL = GetUpdateSQL & "LoadAreaNo='" & G_objService.SB_FormatSQLString(strLoadAreaNo) & "',"
        GetUpdateSQL = GetUpdateSQL & "DestProvinceNo='" & G_objService.SB_FormatSQLString(strDestProvinceNo) & "',"
        GetUpdateSQL = GetUpdateSQL & "DestCityNo='" & G_objService.SB_FormatSQLString(strDestCityNo) & "',"
        GetUpdateSQL = GetUpdateSQL & "DestAreaNo='" & G_objService.SB_FormatSQLString(strDestAreaNo) & "'"

        ' The row is chosen by lOrderPortID, so the key must be the loaded one; with -1, no row
        ' matches.
        GetUpdateSQL = GetUpdateSQL & " Where OrderPortID=" & lOrderPortID
    End Function

    ''' <summary>
    ''' OrderPortID is left out, so the database assigns it and DB_GetInsertID returns it to
    ''' SaveToDB.
    ''' </summary>
    Private Function GetInsertSQL() As String
        '获到插入语句
        Dim strSQL As String

        strSQL = "Insert Into SvcOrderPort ("
        strSQL = strSQL & "LoadingPortNo,"
        strSQL = strSQL & "DeliveryPortNo,"
        strSQL = strSQL & "CargoSource,"
        strSQL = strSQL & "Destination,"
        strSQL = strSQL & "PortRegion,"
        strSQL = strSQL & "PreCarriage,"
        strSQL = strSQL & "LoadingPortName,"
        strSQL = strSQL & "DeliveryPortName,"
        strSQL = strSQL & "MiddlePortNo,"
        strSQL = strSQL & "MiddlePortName,"
        strSQL = strSQL & "PortRegionNo,"
        strSQL = strSQL & "LoadProvinceNo,"
        strSQL = strSQL & "LoadCityNo,"
        strSQL = strSQL & "LoadAreaNo,"
        strSQL = strSQL & "DestProvinceNo,"
        strSQL = strSQL & "DestCityNo,"
        strSQL = strSQL & "DestAreaNo"

        ' The values below must follow the same 17-column order as the list above. Adding a column
        ' means adding it in both places and in GetUpdateSQL and LoadDataFromDB.
        strSQL = strSQL & ") Values("
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLoadingPortNo) & "'," '起运港
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDeliveryPortNo) & "'," '目的港
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCargoSource) & "'," '货源
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDestination) & "'," '目的地
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPortRegion) & "'," '港口分区
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPreCarriage) & "'," '前期运输
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLoadingPortName) & "'," '装港名称
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDeliveryPortName) & "'," '卸港名称
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMiddlePortNo) & "'," '中转港
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMiddlePortName) & "'," '中转港名称
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPortRegionNo) & "'," '卸港地区编号
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLoadProvinceNo) & "'," '装货地省编号
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLoadCityNo) & "'," '装货地市编号
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLoadAreaNo) & "'," '装货地区编号
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDestProvinceNo) & "'," '目的省编号
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDestCityNo) & "'," '目的市编号
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDestAreaNo) & "'" '目的地区编号

        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function


    ''' <summary>
    ''' With bCopy True the field values stay and only the key and status are reset, which leaves a
    ''' copy that SaveToDB will insert.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
        '清空数据
        If bCopy = False Then
            strLoadingPortNo = ""
            strDeliveryPortNo = ""
            strCargoSource = ""
            strDestination = ""
            strPortRegion = ""
            strPreCarriage = ""
            strPreCarriage = ""
            strLoadingPortName = ""
            strDeliveryPortName = ""
            strMiddlePortNo = ""
            strMiddlePortName = ""

            strPortRegionNo = ""
            strLoadProvinceNo = ""
            strLoadCityNo = ""
            strLoadAreaNo = ""
            strDestProvinceNo = ""
            strDestCityNo = ""
            strDestAreaNo = ""

        End If
        ' Runs for either value of bCopy, so after every call the object is New with key -1.
        lObjStatus = SysObjStatusConstants.ObjStat_New

        lOrderPortID = -1

    End Sub

    ''' <summary>
    ''' Called from the constructor, so a new object starts with empty strings rather than Nothing,
    ''' key -1 and status New.
    ''' </summary>
    Private Sub SetDefaultNew()
        '设置缺省值为新增状态
        ClearData()
    End Sub

    ''' <summary>
    ''' Only Normal moves to Edit. A New object stays New so it is still inserted, and NotLoad is
    ''' left unchanged, which SaveToDB then reports as a status error.
    ''' </summary>
    Private Sub ChangeObjStatus()
        '更新对象状态
        Select Case lObjStatus
            Case SysObjStatusConstants.ObjStat_NotLoad '状态未装入

            Case SysObjStatusConstants.ObjStat_New '新增

            Case SysObjStatusConstants.ObjStat_Normal '正常状态
                lObjStatus = SysObjStatusConstants.ObjStat_Edit
            Case SysObjStatusConstants.ObjStat_Edit '编辑状态

        End Select
    End Sub

    ''' <summary>
    ''' Fills only empty names whose port number is set. A name assigned by hand is kept even if it
    ''' no longer matches its number.
    ''' </summary>
    Private Sub CheckPortName()
        '检查名称
        If strLoadingPortName = "" And strLoadingPortNo <> "" Then '起运港名称
            strLoadingPortName = GetPortNameE(strLoadingPortNo)
        End If

        If strDeliveryPortName = "" And strDeliveryPortNo <> "" Then '卸港名称
            strDeliveryPortName = GetPortNameE(strDeliveryPortNo)
        End If
        If strMiddlePortName = "" And strMiddlePortNo <> "" Then '中转港名称
            strMiddlePortName = GetPortNameE(strMiddlePortNo)
        End If
    End Sub
    ''' <summary>
    ''' Looks the number up with MT_ExactSearch under mtPortState and returns the strPortNameC
    ''' value, not strPortNameE.
    ''' </summary>
    Private Function GetPortNameE(ByVal strPortNo As String) As String
        '获到港口名称
        Dim strPortNameE, strPortNameC As String

        ' Both outputs start empty, so the result stays "" when the lookup sets nothing.
        strPortNameC = ""
        strPortNameE = ""
        G_objService.MT_ExactSearch(SysConst.MaintainTypeConstants.mtPortState, strPortNo, "", strPortNameC, strPortNameE)
        Return strPortNameC

    End Function
End Class
