' Holds one port-and-address record of a service order, the loading, delivery and middle ports and
' the load and destination region codes, and keeps it in step with the SvcOrderPort table.
' LoadFromDB, CopyFromDB, SaveToDB and Delete each work through the shared G_objService connection
' and fail with False while it is not connected. An object status drives saving: ClearData leaves
' the object New, a load sets it to Load, and any property change turns Load into Changed.
' SaveToDB then inserts a New object, updates a Changed one or does nothing for a Load one.
' Failures return False and append text to ErrorMessage rather than raising.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex
Imports AWConManage

Public Class SvcOrderPort
    Inherits SysBaseCargo

    ''' <summary>
    ''' Status that SaveToDB branches on; New means no row yet, Load means fields match the row,
    ''' Changed means the row must be rewritten.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Failure text is only ever appended to and is never cleared by any method here, so after
    ''' several failures it holds all their messages one after another.
    ''' </summary>
    Private strErrorMsg As String

    '订单信息
    Private lOrderPortID As Integer

    '地址信息
    Private strLoadingPortNo As String
    Private strDeliveryPortNo As String
    Private strCargoSource As String
    Private strDestination As String
    Private strPortRegion As String
    Private strPreCarriage As String
    Private strLoadingPortName As String
    Private strDeliveryPortName As String
    Private strMiddlePortNo As String
    Private strMiddlePortName As String
    Private strPortRegionNo As String
    Private strLoadProvinceNo As String
    Private strLoadCityNo As String
    Private strLoadAreaNo As String
    Private strDestProvinceNo As String
    Private strDestCityNo As String
    Private strDestAreaNo As String

    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Stores the given service in G_objService only when it reports a live connection; otherwise
    ''' returns False and leaves the previously stored service in place.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            ' Plain assignment with no transition rules, so a caller can force any status,
            ' including one that SaveToDB rejects in its Case Else branch.
            If lObjStatus <> Value Then lObjStatus = Value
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
            lOrderPortID = Value
        End Set
    End Property

    Public Property LoadingPortNo() As String
        Get
            Return strLoadingPortNo
        End Get
        Set(ByVal Value As String)
            ' Setting a new number marks the object changed and then overwrites the loading port
            ' name with a lookup, bypassing the name setter. Set the name after the number to keep
            ' a custom name; setting it before is lost when the number changes.
            If strLoadingPortNo <> Value Then
                strLoadingPortNo = Value
                ChangeObjStatus()

                strLoadingPortName = GetPortNameE(strLoadingPortNo)
            End If
        End Set
    End Property

    Public Property DeliveryPortNo() As String
        Get
            Return strDeliveryPortNo
        End Get
        Set(ByVal Value As String)
            ' Same pattern as LoadingPortNo: a changed number also replaces the delivery port name
            ' with the looked-up name.
            If strDeliveryPortNo <> Value Then
                strDeliveryPortNo = Value
                ChangeObjStatus()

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
            ' Unlike the loading and delivery numbers, changing the middle port number does not
            ' look up a name here; CheckPortName fills the middle name at save time, and only if
            ' it is still blank.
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
    ''' A negative or omitted key falls back to the current OrderPortID; if that is also negative
    ''' (for example -1 after ClearData), the function returns False without touching the fields or
    ''' the error message.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrHand
        If lKey < 0 Then lKey = lOrderPortID

        If lKey < 0 Then Return False

        LoadFromDB = False
        If G_objService.DB_IsConnect() Then
            ' LoadDataFromDB writes the fields directly, so neither ChangeObjStatus nor the port
            ' name lookup runs during a load.
            If LoadDataFromDB(lKey) Then
                lOrderPortID = lKey
                LoadFromDB = True
            Else
                GoTo ErrHand
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrHand
        End If

        ' Reached only after a successful read, so the ID and the Load status are set together and
        ' the object now matches its row.
        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusLoad

        Exit Function

' Any failure, including a key with no row, clears every field and resets the ID to -1 and the
' status to New, so a failed load never leaves half-read data behind.
ErrHand:
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Turns a stored record into an unsaved new one. Example: an object loaded with ID 12 calls
    ''' CopyFromDB(); the key becomes 12, matches the loaded ID, and the fields are kept while the
    ''' ID becomes -1 and the status New, so the next SaveToDB inserts a separate row.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lOrderPortID

        If lKey < 0 Then
            Return False
        ElseIf lKey = lOrderPortID And lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusLoad Then
            lOrderPortID = -1
            lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            Return True
        ElseIf LoadFromDB(lKey) Then
            lOrderPortID = -1
            lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' lFromType and lBillKey are used only on insert, to link the new row to its bill; an update
    ''' or an unchanged object ignores them.
    ''' </summary>
    Public Function SaveToDB(ByVal lFromType As Integer, ByVal lBillKey As Integer) As Boolean
        Dim strSql As String
        On Error GoTo ErrHand

        SaveToDB = False
        If G_objService.DB_IsConnect() Then
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.SysObjStatusNew  '新增对象
                    ' Port names are filled in before the SQL is built, so blank names are stored
                    ' as their looked-up values.
                    CheckPortName()
                    strSql = GetInsertSQL()
                    ' The insert's new key is taken as the object's ID; any value not above zero
                    ' counts as failure.
                    lOrderPortID = G_objService.DB_GetInsertID(strSql, False)
                    If lOrderPortID > 0 Then
                        ' Status and result are set before the bill link runs. If linking fails,
                        ' the function still returns False, but the row exists, the ID is kept and
                        ' the status is Load, so calling SaveToDB again will not insert it a
                        ' second time.
                        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusLoad
                        SaveToDB = True

                        ' GetSetIDsString builds the statement that ties the new OrderPortID to
                        ' the bill given by lFromType and lBillKey under the SvcOrderPort bill
                        ' constant.
                        If Not G_objService.DB_ExecUpdateSQL(GetSetIDsString(G_objService, lFromType, SysConst.SvcIDOrderBillConstants.SvcOrderPort, lBillKey, lOrderPortID), False) Then
                            strErrorMsg = "关联单据错误!"
                            GoTo ErrHand
                        End If
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrHand
                    End If
                Case SysConst.SysObjStatusConstants.SysObjStatusChanged   '修改对象
                    CheckPortName()
                    strSql = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusLoad
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrHand
                    End If
                ' Nothing is written for an unchanged object, and this still counts as a
                ' successful save.
                Case SysConst.SysObjStatusConstants.SysObjStatusLoad  '对象未更改
                    SaveToDB = True
                Case Else   '其他标志是错误的
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrHand
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrHand
        End If

        Exit Function

ErrHand:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Deletes by the given key, or by the current ID when none is given. A key that differs from
    ''' this object's ID still clears this object's fields on success.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSql As String
        On Error GoTo ErrHand

        ' A negative key after the fallback returns False with a prompt message, before any
        ' connection check.
        If lKey < 0 Then lKey = lOrderPortID

        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        Else
            Delete = False
        End If

        If G_objService.DB_IsConnect() Then
            strSql = "Delete SvcOrderPort Where OrderPortID= " & lKey
            ' Success means only that the statement ran; a key with no matching row is still
            ' reported as deleted.
            If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrHand
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrHand
        End If

        ' After a successful delete the fields are emptied and the ID is reset to -1, leaving a
        ' blank New object.
        ClearData()
        Exit Function

ErrHand:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    'Load基本信息到变量中
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim objRst As Recordset
        On Error GoTo ErrHand

        ' The key is an Integer concatenated into the SQL. No row means False, and LoadFromDB then
        ' treats that as an error.
        objRst = G_objService.DB_ExecSelectSQL("Select * From SvcOrderPort Where OrderPortID = " & lKey, False)

        If objRst.EOF Then
            LoadDataFromDB = False
            objRst.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If

        ' Every column goes through SB_MyTrim before being stored. The fields are assigned
        ' directly rather than through the properties, so no status change or name lookup happens.
        strLoadingPortNo = G_objService.SB_MyTrim((objRst.Fields("LoadingPortNo").Value))
        strDeliveryPortNo = G_objService.SB_MyTrim((objRst.Fields("DeliveryPortNo").Value))
        strCargoSource = G_objService.SB_MyTrim((objRst.Fields("CargoSource").Value))
        strDestination = G_objService.SB_MyTrim((objRst.Fields("Destination").Value))
        strPortRegion = G_objService.SB_MyTrim((objRst.Fields("PortRegion").Value))
        strPreCarriage = G_objService.SB_MyTrim((objRst.Fields("PreCarriage").Value))
        strLoadingPortName = G_objService.SB_MyTrim((objRst.Fields("LoadingPortName").Value))
        strDeliveryPortName = G_objService.SB_MyTrim((objRst.Fields("DeliveryPortName").Value))
        strMiddlePortNo = G_objService.SB_MyTrim((objRst.Fields("MiddlePortNo").Value))
        strMiddlePortName = G_objService.SB_MyTrim((objRst.Fields("MiddlePortName").Value))
        strPortRegionNo = G_objService.SB_MyTrim((objRst.Fields("PortRegionNo").Value))
        strLoadProvinceNo = G_objService.SB_MyTrim((objRst.Fields("LoadProvinceNo").Value))
        strLoadCityNo = G_objService.SB_MyTrim((objRst.Fields("LoadCityNo").Value))
        strLoadAreaNo = G_objService.SB_MyTrim((objRst.Fields("LoadAreaNo").Value))
        strDestProvinceNo = G_objService.SB_MyTrim((objRst.Fields("DestProvinceNo").Value))
        strDestCityNo = G_objService.SB_MyTrim((objRst.Fields("DestCityNo").Value))
        strDestAreaNo = G_objService.SB_MyTrim((objRst.Fields("DestAreaNo").Value))

        objRst.Close()

        Exit Function

ErrHand:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The recordset may be Nothing if the select itself failed, and it is closed only while it
        ' is still open, so the cleanup cannot raise a second error.
        If Not objRst Is Nothing Then
            If (objRst.State And ObjectStateEnum.adStateOpen) <> 0 Then objRst.Close()
        End If
        Return False
    End Function

    '定义更新SQL语句
    Private Function GetUpdateSQL() As String
        ' All 17 columns are rewritten on every update, not only the ones changed, and the WHERE
        ' clause uses the current OrderPortID. Each value passes through SB_FormatSQLString and is
        ' wrapped in single quotes.
        Dim strSql As String

        strSql = "Update SvcOrderPort Set "

        strSql = strSql & "LoadingPortNo='" & G_objService.SB_FormatSQLString(strLoadingPortNo) & "',"
        strSql = strSql & "DeliveryPortNo='" & G_objService.SB_FormatSQLString(strDeliveryPortNo) & "',"
        strSql = strSql & "CargoSource='" & G_objService.SB_FormatSQLString(strCargoSource) & "',"
        strSql = strSql & "Destination='" & G_objService.SB_FormatSQLString(strDestination) & "',"
        strSql = strSql & "PortRegion='" & G_objService.SB_FormatSQLString(strPortRegion) & "',"
        strSql = strSql & "PreCarriage='" & G_objService.SB_FormatSQLString(strPreCarriage) & "',"
        strSql = strSql & "LoadingPortName='" & G_objService.SB_FormatSQLString(strLoadingPortName) & "',"
        strSql = strSql & "DeliveryPortName='" & G_objService.SB_FormatSQLString(strDeliveryPortName) & "',"
        strSql = strSql & "MiddlePortNo='" & G_objService.SB_FormatSQLString(strMiddlePortNo) & "',"
        strSql = strSql & "MiddlePortName='" & G_objService.SB_FormatSQLString(strMiddlePortName) & "',"
        strSql = strSql & "PortRegionNo='" & G_objService.SB_FormatSQLString(strPortRegionNo) & "',"
        strSql = strSql & "LoadProvinceNo='" & G_objService.SB_FormatSQLString(strLoadProvinceNo) & "',"
        strSql = strSql & "LoadCityNo='" & G_objService.SB_FormatSQLString(strLoadCityNo) & "',"
        strSql = strSql & "LoadAreaNo='" & G_objService.SB_FormatSQLString(strLoadAreaNo) & "',"
        strSql = strSql & "DestProvinceNo='" & G_objService.SB_FormatSQLString(strDestProvinceNo) & "',"
        strSql = strSql & "DestCityNo='" & G_objService.SB_FormatSQLString(strDestCityNo) & "',"
        ' The last column has no trailing comma, because the WHERE clause follows directly.
        strSql = strSql & "DestAreaNo='" & G_objService.SB_FormatSQLString(strDestAreaNo) & "'"

        strSql = strSql & " Where OrderPortID=" & lOrderPortID

        GetUpdateSQL = strSql
    End Function

    '定义插入SQL语句
    Private Function GetInsertSQL() As String
        ' The column list and the Values list must stay in the same order and count (17 each).
        ' OrderPortID is left out, so its value comes from the database and is read back by
        ' DB_GetInsertID.
        Dim strSql As String

        strSql = "Insert Into SvcOrderPort ("
        strSql = strSql & "LoadingPortNo,"
        strSql = strSql & "DeliveryPortNo,"
        strSql = strSql & "CargoSource,"
        strSql = strSql & "Destination,"
        strSql = strSql & "PortRegion,"
        strSql = strSql & "PreCarriage,"
        strSql = strSql & "LoadingPortName,"
        strSql = strSql & "DeliveryPortName,"
        strSql = strSql & "MiddlePortNo,"
        strSql = strSql & "MiddlePortName,"
        strSql = strSql & "PortRegionNo,"
        strSql = strSql & "LoadProvinceNo,"
        strSql = strSql & "LoadCityNo,"
        strSql = strSql & "LoadAreaNo,"
        strSql = strSql & "DestProvinceNo,"
        strSql = strSql & "DestCityNo,"
        strSql = strSql & "DestAreaNo"

        strSql = strSql & ") Values("
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strLoadingPortNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strDeliveryPortNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strCargoSource) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strDestination) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strPortRegion) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strPreCarriage) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strLoadingPortName) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strDeliveryPortName) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strMiddlePortNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strMiddlePortName) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strPortRegionNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strLoadProvinceNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strLoadCityNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strLoadAreaNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strDestProvinceNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strDestCityNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strDestAreaNo) & "'"

        strSql = strSql & ")"

        GetInsertSQL = strSql
    End Function

    ''' <summary>
    ''' With bCopy False (the default) every field is blanked. With bCopy True the field values are
    ''' kept and only the ID and status are reset to -1 and New, which turns the current data into
    ''' an unsaved new record.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
        If Not bCopy Then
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

        ' Both branches end here, so after ClearData the object always has ID -1 and status New
        ' whatever was passed.
        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
        lOrderPortID = -1
    End Sub

    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Only Load moves to Changed. New stays New so an unsaved object is still inserted rather than
    ''' updated, and Changed and Delete are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.SysObjStatusNew
            Case SysConst.SysObjStatusConstants.SysObjStatusChanged
            Case SysConst.SysObjStatusConstants.SysObjStatusLoad
                lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusChanged
            Case SysConst.SysObjStatusConstants.SysObjStatusDelete
        End Select
    End Sub

    ''' <summary>
    ''' Fills a blank name only when its port number is present, so a name entered by hand is never
    ''' overwritten here. A blank number leaves its name as it is.
    ''' </summary>
    Private Sub CheckPortName()
        If strLoadingPortName = "" And strLoadingPortNo <> "" Then strLoadingPortName = GetPortNameE(strLoadingPortNo)
        If strDeliveryPortName = "" And strDeliveryPortNo <> "" Then strDeliveryPortName = GetPortNameE(strDeliveryPortNo)
        If strMiddlePortName = "" And strMiddlePortNo <> "" Then strMiddlePortName = GetPortNameE(strMiddlePortNo)
    End Sub

    Private Function GetPortNameE(ByVal strPortNo As String) As String
        Dim strPortNameZ As String
        Dim strPortNameE As String

        strPortNameZ = ""
        strPortNameE = ""

        ' Looks up the port number in the maintenance list under the 港口 type constant. The two
        ' name variables are passed to receive the found names, and both start empty in case the
        ' lookup leaves them untouched.
        G_objService.MT_ExactSearch(SysConst.MaintainTypeConstants.港口, strPortNo, "", strPortNameZ, strPortNameE)

        ' Returns the name placed in strPortNameZ, the first of the two output names; strPortNameE
        ' is filled but not used. An unknown number therefore yields whatever the lookup leaves in
        ' that variable, an empty string if it leaves it unchanged.
        GetPortNameE = strPortNameZ
    End Function


End Class
