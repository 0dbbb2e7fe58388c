' Maps one row of the ConMImEx table onto an object that tracks its own changes, and loads, saves,
' copies and deletes that row through G_objService. Every database method calls through
' G_objService, so it must hold a connected service first, for example one passed to SetService.
' lObjStatus links the parts: the constructor and ClearData set it to New, and a successful load
' or insert sets it to Current. Any property setter that really changes a value moves Current to
' Changed, and that status makes SaveToDB issue an INSERT, an UPDATE or nothing. Delete also
' removes linked status and order rows in the same batch.
Imports ADODB

Public Class ConMImEx
    ''' <summary>
    ''' Drives SaveToDB: New inserts, Changed updates, Current does nothing, and any other value
    ''' makes the save fail.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Messages are appended with &amp;, and this class never resets the text, so after several
    ''' failures it holds all of them joined together.
    ''' </summary>
    Private strErrorMsg As String

    '对象属性变量定义
    Private lConMImExID As Integer '有效(外部码,[ConMDesID(0)],保留码) 
    Private lConMConID As Integer
    Private lConStatusID As Integer
    ''' <summary>
    ''' Delete treats a value below 1 here as having no bill. Only in that case does it also remove
    ''' the rows named by the five Order IDs below.
    ''' </summary>
    Private lOrderBillID As Integer
    Private lOrderVslvoyageID As Integer
    Private lOrderCustomerID As Integer
    Private lOrderPortID As Integer
    Private lOrderDisVslvoyageID As Integer
    Private lOrderQuantityID As Integer
    Private strOrderBillCode As String
    Private lConImExType As Integer '描述，如：全满箱出口空满箱出口
    Private strConImExNote As String
    Private strMakingPersonNo As String
    Private dtMakingDate As Date
    Private strMakingTime As String
    Private dtLatestDate As Date
    Private strLatestPersonNo As String
    Private lProvinceType As Integer
    Private strTruckCode As String
    Private strICCode As String
    Private strLocationNo As String
    Private strEIRCode As String
    Private lForIndex As Integer '属性类型(0=out;1=in)
    Private strFromAddress As String
    Private lCustomFlag As Integer '报关标志(0=没有;1=完成)
    Private dtCustomDate As Date
    Private strCustomCode As String
    Private strConCarrAgentNo As String '代理订舱号(DbRechar)
    Private strConCustomerNo As String '物主用户(0=ConCode;(1,2)=User)

    '对象实例时间
    Public Sub New()
        ' Every instance starts in the cleared state, with key -1 and status New, so a SaveToDB
        ' without a prior load inserts a row.
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' The service is accepted only when it reports a live connection. Otherwise False is returned
    ''' and G_objService keeps whatever it held before.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    '外部属性－对象状态
    Public Property objStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            objStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Direct assignment bypasses ChangeObjStatus. Setting enuObjNew makes the next
            ' SaveToDB insert again, and setting enuObjCurrent makes it skip a pending update.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    '外部只读属性－对象处理的出错信息
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    '外部属性－属性值定义

    Public Property ConMImExID() As Integer
        Get
            ConMImExID = lConMImExID
        End Get
        Set(ByVal Value As Integer)
            ' The UPDATE's WHERE clause uses this key. So changing it on a Changed object makes
            ' SaveToDB write onto whichever row has the new key.
            lConMImExID = Value
            '不改变对象状态
        End Set
    End Property

    Public Property ConMConID() As Integer
        Get
            ConMConID = lConMConID
        End Get
        Set(ByVal Value As Integer)
            ' Every setter below follows this pattern: only a real change calls ChangeObjStatus.
            ' Reassigning the same value leaves a Current object Current, and SaveToDB then sends
            ' nothing.
            If lConMConID <> Value Then
                lConMConID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConStatusID() As Integer
        Get
            ConStatusID = lConStatusID
        End Get
        Set(ByVal Value As Integer)
            If lConStatusID <> Value Then
                lConStatusID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderBillID() As Integer
        Get
            OrderBillID = lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            If lOrderBillID <> Value Then
                lOrderBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderVslvoyageID() As Integer
        Get
            OrderVslvoyageID = lOrderVslvoyageID
        End Get
        Set(ByVal Value As Integer)
            If lOrderVslvoyageID <> Value Then
                lOrderVslvoyageID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderCustomerID() As Integer
        Get
            OrderCustomerID = lOrderCustomerID
        End Get
        Set(ByVal Value As Integer)
            If lOrderCustomerID <> Value Then
                lOrderCustomerID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderPortID() As Integer
        Get
            OrderPortID = lOrderPortID
        End Get
        Set(ByVal Value As Integer)
            If lOrderPortID <> Value Then
                lOrderPortID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderDisVslvoyageID() As Integer
        Get
            OrderDisVslvoyageID = lOrderDisVslvoyageID
        End Get
        Set(ByVal Value As Integer)
            If lOrderDisVslvoyageID <> Value Then
                lOrderDisVslvoyageID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderQuantityID() As Integer
        Get
            OrderQuantityID = lOrderQuantityID
        End Get
        Set(ByVal Value As Integer)
            If lOrderQuantityID <> Value Then
                lOrderQuantityID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderBillCode() As String
        Get
            OrderBillCode = strOrderBillCode
        End Get
        Set(ByVal Value As String)
            ' String setters compare with VB's <>, under which Nothing equals an empty string, so
            ' replacing one with the other does not count as a change.
            If strOrderBillCode <> Value Then
                strOrderBillCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConImExType() As Integer
        Get
            ConImExType = lConImExType
        End Get
        Set(ByVal Value As Integer)
            If lConImExType <> Value Then
                lConImExType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConImExNote() As String
        Get
            ConImExNote = strConImExNote
        End Get
        Set(ByVal Value As String)
            If strConImExNote <> Value Then
                strConImExNote = Value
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

    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            ' Dates are compared including the time of day, but the SQL builders store only
            ' yyyy-MM-dd. A change of time alone therefore marks the object Changed without
            ' altering what is saved.
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingTime() As String
        Get
            MakingTime = strMakingTime
        End Get
        Set(ByVal Value As String)
            If strMakingTime <> Value Then
                strMakingTime = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LatestDate() As Date
        Get
            LatestDate = dtLatestDate
        End Get
        Set(ByVal Value As Date)
            If dtLatestDate <> Value Then
                dtLatestDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LatestPersonNo() As String
        Get
            LatestPersonNo = strLatestPersonNo
        End Get
        Set(ByVal Value As String)
            If strLatestPersonNo <> Value Then
                strLatestPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ProvinceType() As Integer
        Get
            ProvinceType = lProvinceType
        End Get
        Set(ByVal Value As Integer)
            If lProvinceType <> Value Then
                lProvinceType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TruckCode() As String
        Get
            TruckCode = strTruckCode
        End Get
        Set(ByVal Value As String)
            If strTruckCode <> Value Then
                strTruckCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ICCode() As String
        Get
            ICCode = strICCode
        End Get
        Set(ByVal Value As String)
            If strICCode <> Value Then
                strICCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LocationNo() As String
        Get
            LocationNo = strLocationNo
        End Get
        Set(ByVal Value As String)
            If strLocationNo <> Value Then
                strLocationNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property EIRCode() As String
        Get
            EIRCode = strEIRCode
        End Get
        Set(ByVal Value As String)
            If strEIRCode <> Value Then
                strEIRCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ForIndex() As Integer
        Get
            ForIndex = lForIndex
        End Get
        Set(ByVal Value As Integer)
            ' Any integer is accepted; nothing here limits it to the values noted at the field.
            If lForIndex <> Value Then
                lForIndex = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FromAddress() As String
        Get
            FromAddress = strFromAddress
        End Get
        Set(ByVal Value As String)
            If strFromAddress <> Value Then
                strFromAddress = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomFlag() As Integer
        Get
            CustomFlag = lCustomFlag
        End Get
        Set(ByVal Value As Integer)
            If lCustomFlag <> Value Then
                lCustomFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomDate() As Date
        Get
            CustomDate = dtCustomDate
        End Get
        Set(ByVal Value As Date)
            If dtCustomDate <> Value Then
                dtCustomDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomCode() As String
        Get
            CustomCode = strCustomCode
        End Get
        Set(ByVal Value As String)
            If strCustomCode <> Value Then
                strCustomCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConCarrAgentNo() As String
        Get
            ConCarrAgentNo = strConCarrAgentNo
        End Get
        Set(ByVal Value As String)
            If strConCarrAgentNo <> Value Then
                strConCarrAgentNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConCustomerNo() As String
        Get
            ConCustomerNo = strConCustomerNo
        End Get
        Set(ByVal Value As String)
            If strConCustomerNo <> Value Then
                strConCustomerNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' Reads one row by key into the fields and marks the object Current. With no argument it
    ''' reloads its own key. A key still negative after that, such as the -1 of a cleared object,
    ''' returns False without touching the database or the error text.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        On Error GoTo L1
        Dim bIsOK1 As Boolean

        If lKey < 0 Then lKey = lConMImExID
        If lKey < 0 Then
            LoadFromDB = False
            Exit Function
        End If

        bIsOK1 = False

        ' The key is stored only after LoadDataFromDB succeeds, so the object never claims a key
        ' whose data it did not read.
        If G_objService.DB_IsConnect = True Then
            If LoadDataFromDB(lKey) = True Then
                lConMImExID = lKey
                bIsOK1 = True
            Else
                ' A missing row lands here as well, so the object is cleared and reset to New
                ' rather than keeping its previous data.
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuObjCurrent

        LoadFromDB = bIsOK1

        Exit Function
L1:
        ' LoadDataFromDB may have filled some fields before failing. ClearData wipes them so no
        ' half-loaded mix survives, and it also sets the key to -1 and the status to New.
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    ''' <summary>
    ''' Turns the object into an unsaved duplicate of a row: the field values stay but the key is
    ''' dropped, so the next SaveToDB inserts a new row. Example: with row 57 loaded and Current,
    ''' CopyFromDB() or CopyFromDB(57) skips the read and sets key -1 and status New. CopyFromDB(60)
    ''' first loads row 60 and then does the same.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lConMImExID

        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lConMImExID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuObjCurrent Then
            lConMImExID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuObjNew
            CopyFromDB = True
        Else
            ' When the load fails, LoadFromDB has already cleared the object, so the previous data
            ' is gone as well.
            If LoadFromDB(lKey) = True Then
                lConMImExID = -1
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuObjNew
                CopyFromDB = True
            Else
                CopyFromDB = False
            End If
        End If

    End Function

    ''' <summary>
    ''' Writes the object according to lObjStatus and returns True when the row matches the object
    ''' afterwards. On failure the status and fields stay as they were, so the call can be repeated.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        Dim strSql As String
        Dim lKey As Integer
        On Error GoTo L1

        If G_objService.DB_IsConnect = True Then
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.enuObjNew
                    strSql = GetInsertSQL()
                    ' The INSERT carries no key column, so the database assigns the key and
                    ' DB_GetInsertID returns it. Only a positive key counts as success, and that
                    ' key then becomes the object's key.
                    lKey = G_objService.DB_GetInsertID(strSql, False)
                    If lKey > 0 Then
                        lConMImExID = lKey
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuObjCurrent
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.enuObjChanged
                    strSql = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSql, False) = True Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuObjCurrent
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' Nothing has changed since the last load or save, so no SQL is sent.
                Case CalvoBex.SysConst.SysObjStatusConstants.enuObjCurrent
                    SaveToDB = True
                    Exit Function
                ' Reached for enuObjError or any other value, including values set through
                ' objStatus.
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
    ''' Deletes the row and its dependent rows in one batch, then clears the object. With no
    ''' argument it uses the object's own key; a key still negative returns False with a message.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean

        Dim strSql As String

        On Error GoTo L1

        If lKey < 0 Then lKey = lConMImExID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        ' Unless the object is Current with this same key, it reloads first. A Changed object is
        ' reloaded too, which discards unsaved edits, so linked IDs edited in memory cannot steer
        ' which dependent rows are removed. A missing row ends the call here.
        If lObjStatus <> CalvoBex.SysConst.SysObjStatusConstants.enuObjCurrent Or lConMImExID <> lKey Then
            If LoadFromDB(lKey) = False Then
                strErrorMsg = "Load From DB Error!"
                Delete = False
                Exit Function
            End If
        End If

        Delete = False
        If G_objService.DB_IsConnect = True Then
            ' Statements are joined by line breaks and sent in one DB_ExecUpdateSQL call. Only
            ' positive IDs add a statement. Example: key 8, ConStatusID 3, OrderBillID -1,
            ' OrderPortID 12 and the other Order IDs -1 give three DELETEs: ConMImEx 8, ConMStatus
            ' 3 and SvcOrderPort 12.
            strSql = "Delete From ConMImEx Where ConMImExID= " & lKey & vbCrLf
            If lConStatusID > 0 Then
                strSql = strSql & "Delete From " _
                    & "ConMStatus Where ConMStatusID=" _
                    & lConStatusID & vbCrLf
            End If
            ' The five order-detail rows are removed only when no bill is linked, meaning
            ' OrderBillID is below 1. When a bill is linked they are left in place.
            If lOrderBillID < 1 Then
                If lOrderVslvoyageID > 0 Then
                    strSql = strSql & "Delete From " & _
                            "SvcOrderVslvoyage" & _
                            " Where OrderVslvoyageID=" & _
                            lOrderVslvoyageID & vbCrLf
                End If
                If lOrderCustomerID > 0 Then
                    strSql = strSql & "Delete From " & _
                            "SvcOrderCustomer" & _
                            " Where OrderCustomerID=" & _
                            lOrderCustomerID & vbCrLf
                End If
                If lOrderPortID > 0 Then
                    strSql = strSql & "Delete From " & _
                            "SvcOrderPort" & _
                            " Where  OrderPortID=" & _
                            lOrderPortID & vbCrLf
                End If
                If lOrderDisVslvoyageID > 0 Then
                    strSql = strSql & "Delete From " & _
                            "SvcOrderDisVslvoyage" & _
                            " Where OrderDisVslvoyageID=" & _
                            lOrderDisVslvoyageID & vbCrLf
                End If
                If lOrderQuantityID > 0 Then
                    strSql = strSql & "Delete From " & _
                            "SvcOrderQuantity" & _
                            " Where OrderQuantityID= " & _
                            lOrderQuantityID & vbCrLf
                End If
            End If

            If G_objService.DB_ExecUpdateSQL(strSql, False) = True Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuObjNew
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

        ' Runs only after a successful delete. It resets all fields, leaving key -1 and status
        ' New.
        Call ClearData()

        Exit Function
L1:
        ' When the batch itself fails, the object keeps the data it loaded above.
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False

    End Function

    '功能：从数据库LOAD对象
    '参数：Key
    '返回：操作执行是否成功
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim rsTmp As Recordset '临时记录

        ' The key is an Integer concatenated into the SELECT. Only the first returned row is read.
        rsTmp = G_objService.DB_ExecSelectSQL _
        ("Select * From ConMImEx Where ConMImExID = " & lKey, False)

        ' EOF on the fresh recordset means no row has this key. False is returned with the fields
        ' untouched, and LoadFromDB then clears them.
        If rsTmp.EOF = True Then
            LoadDataFromDB = False
            rsTmp.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If
        ' Each column passes through the service's numeric, text or date helper before assignment.
        ' Every column named here must exist in the result, or the lookup raises and the handler
        ' below takes over.
        lConMConID = G_objService.SB_MyVal(rsTmp.Fields("ConMConID").Value)
        lConStatusID = G_objService.SB_MyVal(rsTmp.Fields("ConStatusID").Value)
        lOrderBillID = G_objService.SB_MyVal(rsTmp.Fields("OrderBillID").Value)
        lOrderVslvoyageID = G_objService.SB_MyVal(rsTmp.Fields("OrderVslvoyageID").Value)
        lOrderCustomerID = G_objService.SB_MyVal(rsTmp.Fields("OrderCustomerID").Value)
        lOrderPortID = G_objService.SB_MyVal(rsTmp.Fields("OrderPortID").Value)
        lOrderDisVslvoyageID = G_objService.SB_MyVal(rsTmp.Fields("OrderDisVslvoyageID").Value)
        lOrderQuantityID = G_objService.SB_MyVal(rsTmp.Fields("OrderQuantityID").Value)
        strOrderBillCode = G_objService.SB_MyTrim(rsTmp.Fields("OrderBillCode").Value)
        lConImExType = G_objService.SB_MyVal(rsTmp.Fields("ConImExType").Value)
        strConImExNote = G_objService.SB_MyTrim(rsTmp.Fields("ConImExNote").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsTmp.Fields("MakingPersonNo").Value)
        dtMakingDate = G_objService.DB_MyDate(rsTmp.Fields("MakingDate").Value)
        strMakingTime = G_objService.SB_MyTrim(rsTmp.Fields("MakingTime").Value)
        dtLatestDate = G_objService.DB_MyDate(rsTmp.Fields("LatestDate").Value)
        strLatestPersonNo = G_objService.SB_MyTrim(rsTmp.Fields("LatestPersonNo").Value)
        lProvinceType = G_objService.SB_MyVal(rsTmp.Fields("ProvinceType").Value)
        strTruckCode = G_objService.SB_MyTrim(rsTmp.Fields("TruckCode").Value)
        strICCode = G_objService.SB_MyTrim(rsTmp.Fields("ICCode").Value)
        strLocationNo = G_objService.SB_MyTrim(rsTmp.Fields("LocationNo").Value)
        strEIRCode = G_objService.SB_MyTrim(rsTmp.Fields("EIRCode").Value)
        lForIndex = G_objService.SB_MyVal(rsTmp.Fields("ForIndex").Value)
        strFromAddress = G_objService.SB_MyTrim(rsTmp.Fields("FromAddress").Value)
        lCustomFlag = G_objService.SB_MyVal(rsTmp.Fields("CustomFlag").Value)
        dtCustomDate = G_objService.DB_MyDate(rsTmp.Fields("CustomDate").Value)
        strCustomCode = G_objService.SB_MyTrim(rsTmp.Fields("CustomCode").Value)
        strConCarrAgentNo = G_objService.SB_MyTrim(rsTmp.Fields("ConCarrAgentNo").Value)
        strConCustomerNo = G_objService.SB_MyTrim(rsTmp.Fields("ConCustomerNo").Value)
        rsTmp.Close()

        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
        ' rsTmp stays Nothing if the SELECT call itself raised, which is why it is checked before
        ' closing.
        If Not rsTmp Is Nothing AndAlso rsTmp.State = ADODB.ObjectStateEnum.adStateOpen Then rsTmp.Close()
    End Function

    '功能：获取修改SQL
    '参数：无
    '返回：SQL
    Private Function GetUpdateSQL() As String
        Dim strSql As String
        strSql = "Update ConMImEx Set "
        strSql = strSql & "ConMConID=" & lConMConID & ","
        strSql = strSql & "ConStatusID=" & lConStatusID & ","
        strSql = strSql & "OrderBillID=" & lOrderBillID & ","
        strSql = strSql & "OrderVslvoyageID=" & lOrderVslvoyageID & ","
        strSql = strSql & "OrderCustomerID=" & lOrderCustomerID & ","
        strSql = strSql & "OrderPortID=" & lOrderPortID & ","
        strSql = strSql & "OrderDisVslvoyageID=" & lOrderDisVslvoyageID & ","
        strSql = strSql & "OrderQuantityID=" & lOrderQuantityID & ","
        strSql = strSql & "OrderBillCode='" & SqlText(strOrderBillCode) & "',"
        strSql = strSql & "ConImExType=" & lConImExType & ","
        strSql = strSql & "ConImExNote='" & SqlText(strConImExNote) & "',"
        strSql = strSql & "MakingPersonNo='" & SqlText(strMakingPersonNo) & "',"
        strSql = strSql & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd") & "',"
        strSql = strSql & "MakingTime='" & SqlText(strMakingTime) & "',"
        strSql = strSql & "LatestDate='" & Format(dtLatestDate, "yyyy-MM-dd") & "',"
        strSql = strSql & "LatestPersonNo='" & SqlText(strLatestPersonNo) & "',"
        strSql = strSql & "ProvinceType=" & lProvinceType & ","
        strSql = strSql & "TruckCode='" & SqlText(strTruckCode) & "',"
        strSql = strSql & "ICCode='" & SqlText(strICCode) & "',"
        strSql = strSql & "LocationNo='" & SqlText(strLocationNo) & "',"
        strSql = strSql & "EIRCode='" & SqlText(strEIRCode) & "',"
        strSql = strSql & "ForIndex=" & lForIndex & ","
        strSql = strSql & "FromAddress='" & SqlText(strFromAddress) & "',"
        strSql = strSql & "CustomFlag=" & lCustomFlag & ","
        strSql = strSql & "CustomDate='" & Format(dtCustomDate, "yyyy-MM-dd") & "',"
        strSql = strSql & "CustomCode='" & SqlText(strCustomCode) & "',"
        strSql = strSql & "ConCarrAgentNo='" & SqlText(strConCarrAgentNo) & "',"
        strSql = strSql & "ConCustomerNo='" & SqlText(strConCustomerNo) & "'"
        ' SaveToDB uses this only for Changed objects. Those reached Current through a load or
        ' insert that set the key, unless objStatus was assigned directly.
        strSql = strSql & " Where ConMImExID=" & lConMImExID
        GetUpdateSQL = strSql
    End Function

    ''' <summary>
    ''' Builds the INSERT for a New object: 28 columns, without ConMImExID. The column list and the
    ''' Values list must stay in the same order. Adding a field means changing both lists, plus its
    ''' property, LoadDataFromDB, GetUpdateSQL and ClearData.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSql As String

        '形成插入SQL
        strSql = "Insert Into ConMImEx ("
        strSql = strSql & "ConMConID,"
        strSql = strSql & "ConStatusID,"
        strSql = strSql & "OrderBillID,"
        strSql = strSql & "OrderVslvoyageID,"
        strSql = strSql & "OrderCustomerID,"
        strSql = strSql & "OrderPortID,"
        strSql = strSql & "OrderDisVslvoyageID,"
        strSql = strSql & "OrderQuantityID,"
        strSql = strSql & "OrderBillCode,"
        strSql = strSql & "ConImExType,"
        strSql = strSql & "ConImExNote,"
        strSql = strSql & "MakingPersonNo,"
        strSql = strSql & "MakingDate,"
        strSql = strSql & "MakingTime,"
        strSql = strSql & "LatestDate,"
        strSql = strSql & "LatestPersonNo,"
        strSql = strSql & "ProvinceType,"
        strSql = strSql & "TruckCode,"
        strSql = strSql & "ICCode,"
        strSql = strSql & "LocationNo,"
        strSql = strSql & "EIRCode,"
        strSql = strSql & "ForIndex,"
        strSql = strSql & "FromAddress,"
        strSql = strSql & "CustomFlag,"
        strSql = strSql & "CustomDate,"
        strSql = strSql & "CustomCode,"
        strSql = strSql & "ConCarrAgentNo,"
        strSql = strSql & "ConCustomerNo"
        strSql = strSql & ") Values("
        ' Unset link IDs are written as the -1 that ClearData leaves, not as NULL.
        strSql = strSql & lConMConID & ","
        strSql = strSql & lConStatusID & ","
        strSql = strSql & lOrderBillID & ","
        strSql = strSql & lOrderVslvoyageID & ","
        strSql = strSql & lOrderCustomerID & ","
        strSql = strSql & lOrderPortID & ","
        strSql = strSql & lOrderDisVslvoyageID & ","
        strSql = strSql & lOrderQuantityID & ","
        strSql = strSql & "'" & SqlText(strOrderBillCode) & "',"
        strSql = strSql & lConImExType & ","
        strSql = strSql & "'" & SqlText(strConImExNote) & "',"
        strSql = strSql & "'" & SqlText(strMakingPersonNo) & "',"
        ' Example: a cleared object stores '1900-01-01' in this column.
        strSql = strSql & "'" & Format(dtMakingDate, "yyyy-MM-dd") & "',"
        strSql = strSql & "'" & SqlText(strMakingTime) & "',"
        strSql = strSql & "'" & Format(dtLatestDate, "yyyy-MM-dd") & "',"
        strSql = strSql & "'" & SqlText(strLatestPersonNo) & "',"
        strSql = strSql & lProvinceType & ","
        strSql = strSql & "'" & SqlText(strTruckCode) & "',"
        strSql = strSql & "'" & SqlText(strICCode) & "',"
        strSql = strSql & "'" & SqlText(strLocationNo) & "',"
        strSql = strSql & "'" & SqlText(strEIRCode) & "',"
        strSql = strSql & lForIndex & ","
        strSql = strSql & "'" & SqlText(strFromAddress) & "',"
        strSql = strSql & lCustomFlag & ","
        strSql = strSql & "'" & Format(dtCustomDate, "yyyy-MM-dd") & "',"
        strSql = strSql & "'" & SqlText(strCustomCode) & "',"
        strSql = strSql & "'" & SqlText(strConCarrAgentNo) & "',"
        strSql = strSql & "'" & SqlText(strConCustomerNo) & "'"
        strSql = strSql & ")"

        GetInsertSQL = strSql
    End Function

    '去除空格并转义单引号
    Private Function SqlText(ByVal strValue As String) As String
        SqlText = Replace(G_objService.SB_MyTrim(strValue), "'", "''")
    End Function

    ''' <summary>
    ''' Resets every field to its empty value and the status to New: IDs to -1, codes and flags to
    ''' 0, text to empty and dates to 1900-01-01. The -1 IDs are what LoadFromDB, CopyFromDB and
    ''' Delete test with &lt; 0, and what Delete's &gt; 0 checks skip. Because it is Public, a
    ''' caller can reuse one instance for a fresh record.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuObjNew
        lConMImExID = -1
        lConMConID = -1
        lConStatusID = -1
        lOrderBillID = -1
        lOrderVslvoyageID = -1
        lOrderCustomerID = -1
        lOrderPortID = -1
        lOrderDisVslvoyageID = -1
        lOrderQuantityID = -1
        strOrderBillCode = ""
        lConImExType = 0
        strConImExNote = ""
        strMakingPersonNo = ""
        ' VB converts the string to a Date implicitly.
        dtMakingDate = "1900-01-01"
        strMakingTime = ""
        dtLatestDate = "1900-01-01"
        strLatestPersonNo = ""
        lProvinceType = 0
        strTruckCode = ""
        strICCode = ""
        strLocationNo = ""
        strEIRCode = ""
        lForIndex = 0
        strFromAddress = ""
        lCustomFlag = 0
        dtCustomDate = "1900-01-01"
        strCustomCode = ""
        strConCarrAgentNo = ""
        strConCustomerNo = ""
    End Sub

    ''' <summary>
    ''' Called only from the constructor.
    ''' </summary>
    Private Sub SetDefaultNew()
        '设置缺省的基本属性
        Call ClearData()
    End Sub

    '改变对象状态
    Private Sub ChangeObjStatus()
        ' Only Current moves to Changed. New stays New, so edits made before the first save still
        ' lead to an insert. Changed stays as it is, and Error stays Error, so SaveToDB keeps
        ' refusing that object.
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.enuObjNew
            Case CalvoBex.SysConst.SysObjStatusConstants.enuObjChanged
            Case CalvoBex.SysConst.SysObjStatusConstants.enuObjCurrent
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuObjChanged
            Case CalvoBex.SysConst.SysObjStatusConstants.enuObjError
            Case Else
        End Select
    End Sub

End Class
