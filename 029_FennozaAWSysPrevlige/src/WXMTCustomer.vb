' Holds one WXMTCustomer row in private fields and tracks an object status that decides what
' SaveToDB writes. LoadFromDB fills the fields through LoadDataFromDB and marks the object Loaded.
' Property setters that change a value call ChangeObjStatus, which turns Loaded into Changed.
' SaveToDB then sends the INSERT from GetInsertSQL for a New object or the UPDATE from
' GetUpdateSQL for a Changed one. All database work goes through the shared G_objService, which
' SetService can replace, and each database method checks DB_IsConnect first. Failures return
' False and append text to ErrorMessage.
Imports ADODB
Imports CalvoBex.SysConst
Public Class WXMTCustomer
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' SaveToDB branches on this value. Setters change it through ChangeObjStatus, and LoadFromDB,
    ''' SaveToDB, Delete and ClearData assign it directly.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants  'Object的状态(详见enmSysObjStatus)
    ''' <summary>
    ''' Error paths append to this text rather than replace it, so messages from several failed
    ''' calls build up until a caller resets ErrorMessage.
    ''' </summary>
    Private strErrorMsg As String         '出错信息
    ''' <summary>
    ''' Key of the row. ClearData sets it to -1, and LoadFromDB, CopyFromDB and Delete treat any
    ''' negative value as "no record".
    ''' </summary>
    Private lWXCustomerID As Integer
    Private strCustomerNo As String
    Private lCustomerType As Integer
    Private strCustomerName As String
    Private lValidFlag As Integer
    Private lAppType As Integer
    Private strAppID As String
    Private strAppSecret As String
    Private strAppToken As String
    Private strAppEncodingAESKey As String
    Private strAppAccessToken As String
    ''' <summary>
    ''' ClearData resets this to 1900-01-01, and the SQL builders write it as yyyy-MM-dd HH:mm:ss
    ''' text, so it never reaches the database empty.
    ''' </summary>
    Private dtAppAccessTokenTime As Date
    Private strAppJSTicket As String
    Private dtAppJSTicketTime As Date
    Private strAppURL As String
    Private strAppWeiXinID As String
    Private strAppNote As String
    Private strDataURL As String
    Private strEmailSvr As String
    Private strEmailUID As String
    Private strEmailPWD As String
    
    '--公用类模块
    Public Sub New()
        ' A new object starts in the cleared state: status New and key -1. A SaveToDB straight
        ' away would therefore insert.
        SetDefaultNew()
    End Sub
    
    '设置动态的服务器
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        ' The server is swapped in only if it reports a live connection. Otherwise the current
        ' G_objService stays in place and the caller gets False.
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            Return True
        End If
        Return False
    End Function

    
    '----属性----
    '对象状态
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(Value As SysObjStatusConstants)
            ' Unlike the data setters, this writes the status directly without ChangeObjStatus, so
            ' a caller can force any state, for example Changed to make SaveToDB issue an UPDATE.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property
    '消息
    Public Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
        Set(Value As String)
            strErrorMsg = Value
        End Set
    End Property
    Public Property WXCustomerID() As Integer
        Get
            Return lWXCustomerID
        End Get
        Set(Value As Integer)
            ' Setting the key does not call ChangeObjStatus, so a Loaded object stays Loaded. The
            ' new value still changes which row GetUpdateSQL targets and which row LoadFromDB and
            ' Delete use by default.
            lWXCustomerID = Value
        End Set
    End Property
    Public Property CustomerNo() As String
        Get
            Return strCustomerNo
        End Get
        Set(Value As String)
            ' Only a real change marks the object. For a Loaded object with CustomerNo "A01",
            ' assigning "A01" keeps it Loaded, while assigning "A02" makes it Changed. VB string
            ' comparison treats Nothing and "" as equal, so switching between them is not a
            ' change.
            If strCustomerNo <> Value Then
                strCustomerNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CustomerType() As Integer
        Get
            Return lCustomerType
        End Get
        Set(Value As Integer)
            If lCustomerType <> Value Then
                lCustomerType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CustomerName() As String
        Get
            Return strCustomerName
        End Get
        Set(Value As String)
            If strCustomerName <> Value Then
                strCustomerName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ValidFlag() As Integer
        Get
            Return lValidFlag
        End Get
        Set(Value As Integer)
            If lValidFlag <> Value Then
                lValidFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property AppType() As Integer
        Get
            Return lAppType
        End Get
        Set(Value As Integer)
            If lAppType <> Value Then
                lAppType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property AppID() As String
        Get
            Return strAppID
        End Get
        Set(Value As String)
            If strAppID <> Value Then
                strAppID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property AppSecret() As String
        Get
            Return strAppSecret
        End Get
        Set(Value As String)
            If strAppSecret <> Value Then
                strAppSecret = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property AppToken() As String
        Get
            Return strAppToken
        End Get
        Set(Value As String)
            If strAppToken <> Value Then
                strAppToken = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property AppEncodingAESKey() As String
        Get
            Return strAppEncodingAESKey
        End Get
        Set(Value As String)
            If strAppEncodingAESKey <> Value Then
                strAppEncodingAESKey = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property AppAccessToken() As String
        Get
            Return strAppAccessToken
        End Get
        Set(Value As String)
            If strAppAccessToken <> Value Then
                strAppAccessToken = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property AppAccessTokenTime() As Date
        Get
            Return dtAppAccessTokenTime
        End Get
        Set(Value As Date)
            ' Same rule for dates: assigning an equal Date leaves the status as it was.
            If dtAppAccessTokenTime <> Value Then
                dtAppAccessTokenTime = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property AppJSTicket() As String
        Get
            Return strAppJSTicket
        End Get
        Set(Value As String)
            If strAppJSTicket <> Value Then
                strAppJSTicket = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property AppJSTicketTime() As Date
        Get
            Return dtAppJSTicketTime
        End Get
        Set(Value As Date)
            If dtAppJSTicketTime <> Value Then
                dtAppJSTicketTime = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property AppURL() As String
        Get
            Return strAppURL
        End Get
        Set(Value As String)
            If strAppURL <> Value Then
                strAppURL = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property AppWeiXinID() As String
        Get
            Return strAppWeiXinID
        End Get
        Set(Value As String)
            If strAppWeiXinID <> Value Then
                strAppWeiXinID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property AppNote() As String
        Get
            Return strAppNote
        End Get
        Set(Value As String)
            If strAppNote <> Value Then
                strAppNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DataURL() As String
        Get
            Return strDataURL
        End Get
        Set(Value As String)
            If strDataURL <> Value Then
                strDataURL = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property EmailSvr() As String
        Get
            Return strEmailSvr
        End Get
        Set(Value As String)
            If strEmailSvr <> Value Then
                strEmailSvr = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property EmailUID() As String
        Get
            Return strEmailUID
        End Get
        Set(Value As String)
            If strEmailUID <> Value Then
                strEmailUID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property EmailPWD() As String
        Get
            Return strEmailPWD
        End Get
        Set(Value As String)
            If strEmailPWD <> Value Then
                strEmailPWD = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    
    '----内部程序----
    '根据Key载入
    '正常:返回True, lObjectStatus=enmSysObjLoaded
    '出错:返回False,
    '中断:返回False,
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Any runtime error jumps to errExit, which calls ClearData. A failed load therefore wipes
        ' whatever the object held before, including its key, and leaves it New.
        On Error GoTo errExit

        ' The default -1 means "use the current key". A cleared object has key -1, so LoadFromDB()
        ' with no argument returns False at once, without touching the data or the message. A key
        ' of 0 is not rejected.
        If lKey < 0 Then
            lKey = lWXCustomerID
        End If

        If lKey < 0 Then
            Return False
        End If

        Dim blnSuccess As Boolean
        blnSuccess = False

        If G_objService.DB_IsConnect = False Then
            strErrorMsg = "没有数据库联结!"
            GoTo errExit
        End If

        ' A missing row also counts as failure and goes through errExit, so the fields end up
        ' cleared.
        If LoadDataFromDB(lKey) = False Then
            GoTo errExit
        End If

        ' LoadDataFromDB assigns the fields directly, bypassing the setters. Because of that the
        ' status is still whatever it was before, and it must be set to Loaded here so that later
        ' edits register as Changed.
        lWXCustomerID = lKey
        blnSuccess = True
        lObjStatus = SysObjStatusConstants.enmSysObjLoaded
        Return blnSuccess

errExit:
        ClearData()
        ' Appends the text from ErrorToString to any message set before the jump, such as the
        ' no-connection text.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function
    
    ''' <summary>
    ''' Turns the object into an unsaved copy of a stored row. The values stay, but the key becomes
    ''' -1 and the status New, so the next SaveToDB inserts a new row instead of updating the
    ''' source.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then
            lKey = lWXCustomerID
        End If

        If lKey < 0 Then
            Return False
        End If

        ' When this object already holds that record, nothing is read. As on the reload path,
        ' WXCustomerID is dropped and the status flips to New. A Changed record with the same key
        ' takes the Else branch and is reloaded, so unsaved edits are lost.
        If lKey = lWXCustomerID And _
            lObjStatus = SysObjStatusConstants.enmSysObjLoaded Then
            lWXCustomerID = -1
            lObjStatus = SysObjStatusConstants.enmSysObjNew
            CopyFromDB = True
        Else
            ' The load's failure handling applies: if it fails, this object has been cleared and
            ' ErrorMessage holds the reason.
            If LoadFromDB(lKey) = True Then
                ' Detaches the loaded values from their source row after a successful load.
                lWXCustomerID = -1
                lObjStatus = SysObjStatusConstants.enmSysObjNew
                CopyFromDB = True
            Else
                CopyFromDB = False
            End If
        End If
    End Function

    
    '按当前的ObjectStatus更新数据库
    '正常:返回True,lObjectStatus=enmSysObjLoaded
    '出错:返回False
    '中断:返回False
    Public Function SaveToDB() As Boolean
        Dim strSQL As String

        On Error GoTo errExit

        If G_objService.DB_IsConnect = False Then
            strErrorMsg = "没有数据库联结!"
            GoTo errExit
        End If

        ' The status alone decides the statement: New inserts, Changed updates, Loaded needs no
        ' write, and any other state is refused.
        Select Case lObjStatus
            Case SysObjStatusConstants.enmSysObjNew
                strSQL = GetInsertSQL()
                ' The key is overwritten with whatever DB_GetInsertID returns. Only a positive
                ' value counts as success. If it returns 0, the key becomes 0, the status stays
                ' New and the error path runs.
                lWXCustomerID = G_objService.DB_GetInsertID(strSQL)
                If lWXCustomerID > 0 Then
                    lObjStatus = SysObjStatusConstants.enmSysObjLoaded
                    Return True
                End If

                strErrorMsg = "新增数据错误!"
                GoTo errExit
            Case SysObjStatusConstants.enmSysObjChanged
                strSQL = GetUpdateSQL()
                ' The UPDATE targets the current key, so changing WXCustomerID before saving
                ' redirects the write to another row.
                If G_objService.DB_ExecUpdateSQL(strSQL) = True Then
                    lObjStatus = SysObjStatusConstants.enmSysObjLoaded
                    Return True
                End If

                strErrorMsg = "更新数据错误!"
                GoTo errExit
            ' An unchanged Loaded object returns True without touching the database.
            Case SysObjStatusConstants.enmSysObjLoaded
                Return True
            ' A Deleted status, or any value not listed above, lands here.
            Case Else
                strErrorMsg = "当前对象状态错误!"
                GoTo errExit
        End Select

' Unlike LoadFromDB, a failed save keeps all field values and the status, so the caller can
' inspect them or retry.
errExit:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function
    
    '根据Key删除
    '正常  返回True,lObjectStatus=enmSysObjNew
    '中断  返回False
    '出错  返回False
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String

        On Error GoTo errExit
        ' With no argument the current key is used. If that key is negative, the message is set
        ' and False is returned before any connection check.
        If lKey < 0 Then
            lKey = lWXCustomerID
        End If

        If lKey < 0 Then
            strErrorMsg = "请输入编号!"
            Return False
        End If

        Delete = False

        ' The row is removed only when a connection exists. Otherwise execution falls through to
        ' the no-connection message below.
        If G_objService.DB_IsConnect = True Then
            strSQL = "Delete From WXMTCustomer Where WXCustomerID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL) = True Then
                ' On success the code continues to successExit, where ClearData empties this
                ' object. That happens even when lKey named a row other than the one the object
                ' holds.
                lObjStatus = SysObjStatusConstants.enmSysObjNew
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo errExit
            End If

            Delete = True
            GoTo successExit
        End If

        ' Reached only when DB_IsConnect is False.
        strErrorMsg = "没有数据库联结!"
        GoTo errExit

successExit:
        ClearData()
        Exit Function
errExit:
        ' A failed delete keeps the object's data and status unchanged.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function
    
    ''' <summary>
    ''' Reads one row by key into the fields. It returns True when a row was found, and False when
    ''' no row matched or an error occurred.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim strSQL As String
        Dim objRs As ADODB.Recordset

        On Error GoTo errExit

        ' The key is an Integer and is concatenated straight into the WHERE clause.
        strSQL = "Select * From WXMTCustomer Where WXCustomerID = " & lKey
        objRs = G_objService.DB_ExecSelectSQL(strSQL)

        ' No matching row returns False with no error text, and the recordset is still closed on
        ' the successExit path.
        If objRs.EOF = True Then
            LoadDataFromDB = False
            GoTo successExit
        End If

        LoadDataFromDB = True
        ' Each column is converted by a G_objService helper before being assigned to a field. None
        ' of these assignments go through the property setters, so the status is left for
        ' LoadFromDB to set.
        lWXCustomerID = G_objService.SB_MyVal(objRs.Fields("WXCustomerID").Value)
        strCustomerNo = G_objService.SB_MyTrim(objRs.Fields("CustomerNo").Value)
        lCustomerType = G_objService.SB_MyVal(objRs.Fields("CustomerType").Value)
        strCustomerName = G_objService.SB_MyTrim(objRs.Fields("CustomerName").Value)
        lValidFlag = G_objService.SB_MyVal(objRs.Fields("ValidFlag").Value)
        lAppType = G_objService.SB_MyVal(objRs.Fields("AppType").Value)
        strAppID = G_objService.SB_MyTrim(objRs.Fields("AppID").Value)
        strAppSecret = G_objService.SB_MyTrim(objRs.Fields("AppSecret").Value)
        strAppToken = G_objService.SB_MyTrim(objRs.Fields("AppToken").Value)
        strAppEncodingAESKey = G_objService.SB_MyTrim(objRs.Fields("AppEncodingAESKey").Value)
        strAppAccessToken = G_objService.SB_MyTrim(objRs.Fields("AppAccessToken").Value)
        dtAppAccessTokenTime = G_objService.DB_MyDate(objRs.Fields("AppAccessTokenTime").Value)
        strAppJSTicket = G_objService.SB_MyTrim(objRs.Fields("AppJSTicket").Value)
        dtAppJSTicketTime = G_objService.DB_MyDate(objRs.Fields("AppJSTicketTime").Value)
        strAppURL = G_objService.SB_MyTrim(objRs.Fields("AppURL").Value)
        strAppWeiXinID = G_objService.SB_MyTrim(objRs.Fields("AppWeiXinID").Value)
        strAppNote = G_objService.SB_MyTrim(objRs.Fields("AppNote").Value)
        strDataURL = G_objService.SB_MyTrim(objRs.Fields("DataURL").Value)
        strEmailSvr = G_objService.SB_MyTrim(objRs.Fields("EmailSvr").Value)
        strEmailUID = G_objService.SB_MyTrim(objRs.Fields("EmailUID").Value)
        strEmailPWD = G_objService.SB_MyTrim(objRs.Fields("EmailPWD").Value)

successExit:
        ' Both exits close the recordset, but only if it exists and is open, because an error may
        ' occur before or during the select.
        If Not objRs Is Nothing AndAlso objRs.State = ObjectStateEnum.adStateOpen Then objRs.Close()
        Exit Function
errExit:
        strErrorMsg = strErrorMsg & ErrorToString()
        If Not objRs Is Nothing AndAlso objRs.State = ObjectStateEnum.adStateOpen Then objRs.Close()
        Return False

    End Function
    
    ''' <summary>
    ''' Builds a single UPDATE that writes every data column from the current fields. Text values go
    ''' through SB_FormatSQLString inside single quotes, integers are written bare, and dates are
    ''' written as formatted text. Nothing is executed here; SaveToDB runs the statement.
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update WXMTCustomer Set "
        strSQL = strSQL & "CustomerNo='" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQL = strSQL & "CustomerType=" & lCustomerType & ","
        strSQL = strSQL & "CustomerName='" & G_objService.SB_FormatSQLString(strCustomerName) & "',"
        strSQL = strSQL & "ValidFlag=" & lValidFlag & ","
        strSQL = strSQL & "AppType=" & lAppType & ","
        strSQL = strSQL & "AppID='" & G_objService.SB_FormatSQLString(strAppID) & "',"
        strSQL = strSQL & "AppSecret='" & G_objService.SB_FormatSQLString(strAppSecret) & "',"
        strSQL = strSQL & "AppToken='" & G_objService.SB_FormatSQLString(strAppToken) & "',"
        strSQL = strSQL & "AppEncodingAESKey='" & G_objService.SB_FormatSQLString(strAppEncodingAESKey) & "',"
        strSQL = strSQL & "AppAccessToken='" & G_objService.SB_FormatSQLString(strAppAccessToken) & "',"
        ' A cleared date is written as '1900-01-01 00:00:00'.
        strSQL = strSQL & "AppAccessTokenTime='" & Format(dtAppAccessTokenTime, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "AppJSTicket='" & G_objService.SB_FormatSQLString(strAppJSTicket) & "',"
        strSQL = strSQL & "AppJSTicketTime='" & Format(dtAppJSTicketTime, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "AppURL='" & G_objService.SB_FormatSQLString(strAppURL) & "',"
        strSQL = strSQL & "AppWeiXinID='" & G_objService.SB_FormatSQLString(strAppWeiXinID) & "',"
        strSQL = strSQL & "AppNote='" & G_objService.SB_FormatSQLString(strAppNote) & "',"
        strSQL = strSQL & "DataURL='" & G_objService.SB_FormatSQLString(strDataURL) & "',"
        strSQL = strSQL & "EmailSvr='" & G_objService.SB_FormatSQLString(strEmailSvr) & "',"
        strSQL = strSQL & "EmailUID='" & G_objService.SB_FormatSQLString(strEmailUID) & "',"
        strSQL = strSQL & "EmailPWD='" & G_objService.SB_FormatSQLString(strEmailPWD) & "'"

        ' The WHERE clause uses the current key. A cleared object would produce "Where
        ' WXCustomerID=-1".
        strSQL = strSQL & " Where WXCustomerID=" & lWXCustomerID
        GetUpdateSQL = strSQL

    End Function
    
    ''' <summary>
    ''' Builds the INSERT without the WXCustomerID column. SaveToDB obtains the new key from
    ''' DB_GetInsertID. The column list and the value list must stay in the same order, because
    ''' values are matched to columns by position.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into WXMTCustomer ("
        strSQL = strSQL & "CustomerNo,"
        strSQL = strSQL & "CustomerType,"
        strSQL = strSQL & "CustomerName,"
        strSQL = strSQL & "ValidFlag,"
        strSQL = strSQL & "AppType,"
        strSQL = strSQL & "AppID,"
        strSQL = strSQL & "AppSecret,"
        strSQL = strSQL & "AppToken,"
        strSQL = strSQL & "AppEncodingAESKey,"
        strSQL = strSQL & "AppAccessToken,"
        strSQL = strSQL & "AppAccessTokenTime,"
        strSQL = strSQL & "AppJSTicket,"
        strSQL = strSQL & "AppJSTicketTime,"
        strSQL = strSQL & "AppURL,"
        strSQL = strSQL & "AppWeiXinID,"
        strSQL = strSQL & "AppNote,"
        strSQL = strSQL & "DataURL,"
        strSQL = strSQL & "EmailSvr,"
        strSQL = strSQL & "EmailUID,"
        strSQL = strSQL & "EmailPWD"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        ' Integer fields are appended unquoted. A CustomerType of 2 adds "2," to the statement.
        strSQL = strSQL & lCustomerType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerName) & "',"
        strSQL = strSQL & lValidFlag & ","
        strSQL = strSQL & lAppType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAppID) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAppSecret) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAppToken) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAppEncodingAESKey) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAppAccessToken) & "',"
        strSQL = strSQL & "'" & Format(dtAppAccessTokenTime, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAppJSTicket) & "',"
        strSQL = strSQL & "'" & Format(dtAppJSTicketTime, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAppURL) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAppWeiXinID) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAppNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDataURL) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strEmailSvr) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strEmailUID) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strEmailPWD) & "'"
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL

    End Function

    
    '清空所有的数据
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Resets every field, sets the status to New and sets the key to -1, the value the key
        ' checks read as "no record". LoadFromDB's error path, Delete's success path and the
        ' constructor all rely on it.
        lObjStatus = SysObjStatusConstants.enmSysObjNew
        lWXCustomerID = -1
        strCustomerNo = ""
        lCustomerType = 0
        strCustomerName = ""
        lValidFlag = 0
        lAppType = 0
        strAppID = ""
        strAppSecret = ""
        strAppToken = ""
        strAppEncodingAESKey = ""
        strAppAccessToken = ""
        ' The string literal is converted to a Date on assignment. Both time fields get this same
        ' reset value.
        dtAppAccessTokenTime = "1900-01-01"
        strAppJSTicket = ""
        dtAppJSTicketTime = "1900-01-01"
        strAppURL = ""
        strAppWeiXinID = ""
        strAppNote = ""
        strDataURL = ""
        strEmailSvr = ""
        strEmailUID = ""
        strEmailPWD = ""
    End Sub

    '设置为新增对象
    '所有数据清空，lObjectStatus=enmSysObjNew
    Private Sub SetDefaultNew()
        ' Runs from the constructor, so a new object starts exactly as ClearData leaves it.
        ClearData()
    End Sub

    '设置object的状态
    Private Sub ChangeObjStatus()
        ' Only Loaded becomes Changed. A New object stays New, so edits before the first save
        ' still produce an INSERT. Changed stays Changed, and Deleted stays Deleted, which
        ' SaveToDB refuses.
        Select Case lObjStatus
            Case SysObjStatusConstants.enmSysObjNew

            Case SysObjStatusConstants.enmSysObjChanged

            Case SysObjStatusConstants.enmSysObjLoaded
                lObjStatus = SysObjStatusConstants.enmSysObjChanged
            Case SysObjStatusConstants.enmSysObjDeleted

        End Select
    End Sub
    
End Class
