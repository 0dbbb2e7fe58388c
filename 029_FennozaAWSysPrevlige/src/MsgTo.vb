' Maps one row of the MsgTo table, keyed by ToPersonID, onto an object that can be loaded, copied,
' saved and deleted through the service object stored by SetService. Data property setters pass
' through ChangeObjStatus, which turns a loaded (SysBrowse) object into SysUpdate. SaveToDB then
' picks an insert or update statement from that status and returns the object to SysBrowse.
' LoadFromDB fills the fields through LoadDataFromDB, and CopyFromDB turns a loaded row into a new
' unsaved object by resetting its key. Every database method calls G_objService directly, so
' SetService has to succeed first. Failures return False and leave text in strErrorMsg.
Option Strict Off
Option Explicit On

Imports ADODB
Imports System.Math
Imports CalvoBex

Public Class MsgTo
    Inherits SysBaseCargo

    ''' <summary>
    ''' Drives SaveToDB. SysNew inserts, SysUpdate updates and SysBrowse writes nothing. Any other
    ''' value, SysDelete included, fails.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Failure paths either set a fixed message and then append the current runtime error text, or
    ''' only append. After an earlier failure, later text can pile onto what is already here.
    ''' </summary>
    Private strErrorMsg As String   '错误信息。

    ''' <summary>
    ''' Record key. ClearData and CopyFromDB set it to -1 to mean the object has no saved row.
    ''' LoadFromDB, CopyFromDB and Delete fall back to this value when called without a key.
    ''' </summary>
    Private lToPersonID As Integer
    Private lMessageID As Integer
    Private lMSGSendType As Integer
    Private strToPerson As String
    Private lReadFlag As Integer
    ''' <summary>
    ''' ClearData defaults it to 1900-01-01. Both SQL builders write it in yyyy-MM-dd HH:mm:ss form.
    ''' </summary>
    Private dtReadDate As Date
    Private lSendCount As Integer
    Private strSendError As String

    '======================================================================
    '过程:      Class_Initialize()
    '类型:      事件 - Private
    '日期:      2002-09-30
    '说明:      初始化时，将对象设置为默认状态，基本数据变量设置为默认值。
    '======================================================================
    Public Sub New()

        '对象设置为默认状态，基本数据变量设置为默认值。
        SetDefaultNew()
    End Sub

    '======================================================================
    '过程:      SetService(SysSvc As SysService) As Boolean
    '参数:      SysSvc -数据服务部件对象
    '返回:      True-数据设置成功。False-数据设置失败。
    '类型:      函数 - Public
    '日期:      2002-10-25
    '说明:      设置数据服务部件属性对象。
    '======================================================================
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        ' A disconnected service is refused and any service stored earlier is kept, so callers
        ' must check the result.
        If Not objSvc.DB_IsConnect Then Return False
        ' Every database method of this class goes through this reference, so this call has to
        ' come before LoadFromDB, SaveToDB or Delete.
        G_objService = objSvc


        Return True
    End Function

    '======================================================================
    '以下为所有属性定义
    '======================================================================
    '过程:      ObjStatus() As SysObjStatusConstants
    '类型:      属性 - Public
    '日期:      2002-09-30
    '说明:      对象状态: SysNew -新增，SysBrowse -浏览，SysUpdate -修改
    '======================================================================
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal lNewValue As CalvoBex.SysConst.SysObjStatusConstants)
            ' Direct assignment bypasses ChangeObjStatus. A caller can force SysUpdate to make
            ' SaveToDB issue an update, or SysNew to make it insert again.
            If lObjStatus <> lNewValue Then
                lObjStatus = lNewValue
            End If
        End Set
    End Property

    '过程:      ErrorMessage() As String
    '类型:      属性 - Public
    '日期:      2002-09-30
    '说明:      返回最近一次的错误信息。
    '======================================================================
    Public Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
        Set(ByVal sNewValue As String)
            ' This setter is the only way for a caller to clear the error text. The class itself
            ' only sets or appends it.
            strErrorMsg = sNewValue
        End Set
    End Property

    '过程:      ToPersonID() As Long
    '类型:      属性 - Public
    '日期:      2002-09-30
    '说明:      员工编号。
    '======================================================================
    Public Property ToPersonID() As Integer
        Get
            ToPersonID = lToPersonID
        End Get
        Set(ByVal lNewValue As Integer)
            ' Changing the key does not call ChangeObjStatus, so a loaded object stays SysBrowse.
            ' The new key reaches the database only once some other field change has moved the
            ' status to SysUpdate.
            lToPersonID = lNewValue
        End Set
    End Property

    '过程:      MessageID() As Long
    '类型:      属性 - Public
    '日期:      2002-09-30
    '说明:      消息记录编号。
    '======================================================================
    Public Property MessageID() As Integer
        Get
            MessageID = lMessageID
        End Get
        Set(ByVal lNewValue As Integer)
            ' Assigning an equal value returns early, so rewriting the same data never marks a
            ' loaded object as modified. The other data setters follow the same pattern.
            If lMessageID = lNewValue Then Exit Property
            lMessageID = lNewValue
            ' Moves SysBrowse to SysUpdate so SaveToDB will write the change. SysNew keeps its
            ' status, so the edit still goes out with the insert.
            ChangeObjStatus()
        End Set
    End Property

    '过程:      MSGSendType() As Long
    '类型:      属性 - Public
    '日期:      2002-09-30
    '说明:      消息发送方式。
    '======================================================================
    Public Property MSGSendType() As Integer
        Get
            MSGSendType = lMSGSendType
        End Get
        Set(ByVal lNewValue As Integer)
            If lMSGSendType = lNewValue Then Exit Property
            lMSGSendType = lNewValue
            ChangeObjStatus()
        End Set
    End Property

    '过程:      ToPerson() As String
    '类型:      属性 - Public
    '日期:      2002-09-30
    '说明:      消息接收人员。
    '======================================================================
    Public Property ToPerson() As String
        Get
            ToPerson = strToPerson
        End Get
        Set(ByVal sNewValue As String)
            If strToPerson = sNewValue Then Exit Property
            strToPerson = sNewValue
            ChangeObjStatus()
        End Set
    End Property

    '过程:      ReadFlag() As Long
    '类型:      属性 - Public
    '日期:      2002-09-30
    '说明:      消息阅读标记。
    '======================================================================
    Public Property ReadFlag() As Integer
        Get
            ReadFlag = lReadFlag
        End Get
        Set(ByVal lNewValue As Integer)
            If lReadFlag = lNewValue Then Exit Property
            lReadFlag = lNewValue
            ChangeObjStatus()
        End Set
    End Property

    '过程:      ReadDate() As Date
    '类型:      属性 - Public
    '日期:      2002-09-30
    '说明:      消息阅读日期。
    '======================================================================
    Public Property ReadDate() As Date
        Get
            ReadDate = dtReadDate
        End Get
        Set(ByVal dtNewValue As Date)
            If dtReadDate = dtNewValue Then Exit Property
            dtReadDate = dtNewValue
            ChangeObjStatus()
        End Set
    End Property

    '过程:      SendCount() As Long
    '类型:      属性 - Public
    '日期:      2002-09-30
    '说明:      发送次数。
    '======================================================================
    Public Property SendCount() As Integer
        Get
            SendCount = lSendCount
        End Get
        Set(ByVal lNewValue As Integer)
            If lSendCount = lNewValue Then Exit Property
            lSendCount = lNewValue
            ChangeObjStatus()
        End Set
    End Property

    '过程:      SendError() As String
    '类型:      属性 - Public
    '日期:      2002-09-30
    '说明:      最后一次发送错误。
    '======================================================================
    Public Property SendError() As String
        Get
            SendError = strSendError
        End Get
        Set(ByVal sNewValue As String)
            If strSendError = sNewValue Then Exit Property
            strSendError = sNewValue
            ChangeObjStatus()
        End Set
    End Property

    '======================================================================
    '以上为所有属性定义
    '======================================================================

    '======================================================================
    '过程:      LoadFromDB(lKey As Long) As Boolean
    '参数:      lKey -关键字
    '返回:      True-读取数据成功，False-读取数据失败。
    '类型:      函数 - Public
    '日期:      2002-09-27
    '说明:      从数据库中读取一个对象数据。
    '======================================================================
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        ' Any runtime error below jumps to L1, which clears the object and records the error text.
        On Error GoTo L1

        ' Called with no argument, this reloads the current key. After ClearData that key is -1,
        ' so the next check returns False without clearing anything or touching strErrorMsg.
        If lKey < 0 Then lKey = lToPersonID
        If lKey < 0 Then Return False

        LoadFromDB = False
        If G_objService.DB_IsConnect Then
            ' A False result, including when no row matches, also goes to L1. A failed load past
            ' the key check therefore always leaves the object cleared and in SysNew.
            If Not LoadDataFromDB(lKey) Then GoTo L1
            ' LoadDataFromDB already copied ToPersonID from the row; this pins it to the requested
            ' key.
            lToPersonID = lKey
            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Only a successful load reaches this point, marking the fields as matching the stored
        ' row.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysBrowse
        Exit Function
L1:
        ClearData()
        ' The message set just before the jump, if any, is kept, and the current runtime error
        ' text is added after it.
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    '======================================================================
    '过程:      CopyFromDB(lKey As Long) As Boolean
    '参数:      lKey -关键字
    '返回:      True-复制成功，False-复制失败。
    '类型:      函数 - Public
    '日期:      2002-09-27
    '说明:      通过数据库复制生成一个新的对象。
    '======================================================================
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        ' Example: a modified object with key 7 is in SysUpdate, so CopyFromDB() skips the
        ' shortcut below and reloads row 7. This drops the unsaved edits before the copy is made.
        If lKey < 0 Then lKey = lToPersonID
        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lToPersonID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysBrowse Then
            lToPersonID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysNew
            CopyFromDB = True
        ElseIf LoadFromDB(lKey) Then
            lToPersonID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysNew
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If

    End Function

    '======================================================================
    '过程:      SaveToDB() As Boolean
    '返回:      True-存储数据成功，False-存储数据失败。
    '类型:      函数 - Public
    '日期:      2002-09-27
    '说明:      将对象数据存储到数据库中。
    '======================================================================
    Public Function SaveToDB() As Boolean

        ' Every failure branch jumps to L2, which keeps the object's fields and status as they
        ' were.
        On Error GoTo L2

        If G_objService.DB_IsConnect Then '如果数据库已建立联结则..
            Dim strSQL As String
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.SysNew
                    '数据库中新加入一条记录。
                    strSQL = GetInsertSQL()
                    ' The insert statement leaves out ToPersonID. DB_GetInsertID runs the
                    ' statement, and its result becomes the key, with only a positive value
                    ' counted as success.
                    lToPersonID = G_objService.DB_GetInsertID(strSQL, False)
                    If lToPersonID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysBrowse
                        SaveToDB = True
                    Else
                        ' The status stays SysNew, so another SaveToDB call attempts another
                        ' insert.
                        strErrorMsg = "新增数据错误!"
                        GoTo L2
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.SysUpdate
                    strSQL = GetUpdateSQL()
                    ' On failure the status stays SysUpdate, so a later SaveToDB retries the same
                    ' update.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysBrowse
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L2
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.SysBrowse
                    '数据库中已经存在该记录则无须存储。
                    SaveToDB = True

                ' SysDelete or any unexpected status ends here as a failure, with nothing written.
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

    '======================================================================
    '过程:      Delete() As Boolean
    '返回:      True-删除数据成功，False-删除数据失败。
    '类型:      函数 - Public
    '日期:      2002-09-27
    '说明:      从内存或数据库中删除一个对象。
    '======================================================================
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean

        ' Errors jump to L1, which records the text but, unlike LoadFromDB, does not clear the
        ' object.
        On Error GoTo L1

        ' With no argument, this removes the row of the object's own key.
        If lKey < 0 Then lKey = lToPersonID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect Then '如果数据库已建立联结则..
            Dim strSQL As String
            ' Removes every MsgTo row whose ToPersonID equals the key.
            strSQL = "Delete From MsgTo Where ToPersonID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysNew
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
        ' Reached only after a successful delete. The object is cleared even when a key was passed
        ' in that differs from the one it holds.
        ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    '======================================================================
    '过程:      LoadDataFromDB(lKey As Long) As Boolean
    '参数:      lKey -关键字
    '返回:      True-读取数据成功，False-读取数据失败。
    '类型:      函数 - Private
    '日期:      2002-09-30
    '说明:      从数据库中读取一个对象数据。
    '======================================================================
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        ' Reads only the first matching row. The recordset is closed on every path, including the
        ' error path at L0.
        On Error GoTo L0

        Dim objTmp As Recordset

        objTmp = G_objService.DB_ExecSelectSQL("Select * From MsgTo Where ToPersonID = " & lKey, False)
        ' When no row matches, this returns False without adding a message. LoadFromDB then
        ' appends the current error text.
        If objTmp.EOF Then objTmp.Close() : LoadDataFromDB = False : Exit Function

        LoadDataFromDB = True

        ' Columns are read by name through the service's conversion helpers, so these names must
        ' match the MsgTo table.
        lToPersonID = G_objService.SB_MyVal(objTmp.Fields("ToPersonID").Value)
        lMessageID = G_objService.SB_MyVal(objTmp.Fields("MessageID").Value)
        lMSGSendType = G_objService.SB_MyVal(objTmp.Fields("MSGSendType").Value)
        strToPerson = G_objService.SB_MyTrim(objTmp.Fields("ToPerson").Value)
        lReadFlag = G_objService.SB_MyVal(objTmp.Fields("ReadFlag").Value)
        dtReadDate = G_objService.DB_MyDate(objTmp.Fields("ReadDate").Value)
        lSendCount = G_objService.SB_MyVal(objTmp.Fields("SendCount").Value)
        strSendError = G_objService.SB_MyTrim(objTmp.Fields("SendError").Value)
        objTmp.Close()
        Exit Function
L0:
        ' The Nothing check covers an error raised before DB_ExecSelectSQL handed back a
        ' recordset.
        If Not objTmp Is Nothing AndAlso objTmp.State <> ObjectStateEnum.adStateClosed Then objTmp.Close()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
    End Function

    '======================================================================
    '过程:      GetUpdateSQL() As String
    '返回:      生成的SQL语句字符串.
    '类型:      函数 - Friend
    '日期:      2002-09-30
    '说明:      生成更新数据表的SQL语句。
    '======================================================================
    Friend Function GetUpdateSQL() As String
        ' Example: key 7, MessageID 5, MSGSendType 1, ReadFlag 0, the default ReadDate and
        ' SendCount 2 give Update MsgTo Set
        ' MessageID=5,MSGSendType=1,ToPerson='…',ReadFlag=0,ReadDate='1900-01-01
        ' 00:00:00',SendCount=2,SendError='…' Where ToPersonID=7. Both text fields are passed
        ' through SB_FormatSQLString before being quoted.
        Dim strSQL As String

        Dim strTableName As String
        strTableName = "MsgTo"
        strSQL = "Update " & strTableName & " Set "
        strSQL = strSQL & "MessageID=" & lMessageID & ","
        strSQL = strSQL & "MSGSendType=" & lMSGSendType & ","
        strSQL = strSQL & "ToPerson='" & G_objService.SB_FormatSQLString(strToPerson) & "',"
        strSQL = strSQL & "ReadFlag=" & lReadFlag & ","
        ' The date goes in as quoted text in a fixed pattern, with MM for month and mm for
        ' minutes, so the database has to accept that literal form.
        strSQL = strSQL & "ReadDate='" & Format(dtReadDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "SendCount=" & lSendCount & ","
        strSQL = strSQL & "SendError='" & G_objService.SB_FormatSQLString(strSendError) & "'"

        ' The row is chosen by the object's own key, so it must still hold the key of the loaded
        ' row.
        strSQL = strSQL & " Where ToPersonID=" & lToPersonID

        GetUpdateSQL = strSQL
    End Function

    '======================================================================
    '过程:      GetInsertSQL() As String
    '返回:      生成的SQL语句字符串.
    '类型:      函数 - Friend
    '日期:      2002-09-30
    '说明:      生成在数据表中新增记录的SQL语句。
    '======================================================================
    Friend Function GetInsertSQL() As String
        ' ToPersonID is not listed because the key comes back from DB_GetInsertID. When a field is
        ' added, the column list and the value list must keep the same order.
        Dim strSQL As String

        Dim strTableName As String
        strTableName = "MsgTo"
        strSQL = "Insert Into " & strTableName & " ("
        strSQL = strSQL & "MessageID,"
        strSQL = strSQL & "MSGSendType,"
        strSQL = strSQL & "ToPerson,"
        strSQL = strSQL & "ReadFlag,"
        strSQL = strSQL & "ReadDate,"
        strSQL = strSQL & "SendCount,"
        strSQL = strSQL & "SendError"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lMessageID & ","
        strSQL = strSQL & lMSGSendType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strToPerson) & "',"
        strSQL = strSQL & lReadFlag & ","
        strSQL = strSQL & "'" & Format(dtReadDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lSendCount & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSendError) & "'"
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function

    '======================================================================
    '过程:      ClearData(bCopy Boolean)
    '类型:      函数 - Public
    '日期:      2002-09-30
    '说明:      将对象设置为默认状态，基本数据变量设置为默认值。
    '======================================================================
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        ' Resets to SysNew so that the next SaveToDB inserts. Both IDs become -1, the marker the
        ' key checks treat as no record.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysNew
        lToPersonID = -1
        lMessageID = -1
        lMSGSendType = 0
        strToPerson = ""
        lReadFlag = 0
        ' Option Strict Off lets this string convert to a Date at run time.
        dtReadDate = "1900-01-01"
        lSendCount = 0
        strSendError = ""
    End Sub

    '======================================================================
    '过程:      SetDefaultNew()
    '类型:      函数 - Private
    '日期:      2002-09-30
    '说明:      将对象设置为默认状态，基本数据变量设置为默认值。
    '======================================================================
    Private Sub SetDefaultNew()

        ClearData()
    End Sub

    '======================================================================
    '过程:      ChangeObjStatus()
    '类型:      函数 - Private
    '日期:      2002-09-30
    '说明:      修改对象状态。
    '======================================================================
    Private Sub ChangeObjStatus()
        ' Only SysBrowse changes. A new object stays SysNew so its later edits still go out in one
        ' insert, and SysUpdate and SysDelete are left alone.
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.SysNew
                '如果当前为新增状态则不需修改。
            Case CalvoBex.SysConst.SysObjStatusConstants.SysUpdate
                '如果当前为更新状态则不需修改。
            Case CalvoBex.SysConst.SysObjStatusConstants.SysBrowse
                '如果当前为浏览状态则修改为更新状态。
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysUpdate
            Case CalvoBex.SysConst.SysObjStatusConstants.SysDelete
                '如果当前为删除状态则不需修改。
        End Select
    End Sub

End Class
