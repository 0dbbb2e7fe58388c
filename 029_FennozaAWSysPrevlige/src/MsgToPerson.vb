' Maps one row of the MsgToPerson table, keyed by ToPersonID, onto an object that can be loaded,
' copied, saved and deleted through the service object stored by SetService. Data setters run
' ChangeObjStatus, which moves a loaded (SysBrowse) object to SysUpdate. SaveToDB uses that status
' to run the insert or update statement built by the private SQL builders, and then returns the
' object to SysBrowse. LoadFromDB reads the row through LoadDataFromDB, and CopyFromDB reuses
' loaded values as a new unsaved object. Every database call goes through G_objService, so
' SetService must succeed before them. Errors give False and text in strErrorMsg.
Option Strict Off
Option Explicit On

Imports ADODB
Imports System.Math
Imports CalvoBex

Public Class MsgToPerson
    Inherits SysBaseCargo

    ''' <summary>
    ''' SaveToDB branches on this. SysNew inserts, SysUpdate updates and SysBrowse needs no write.
    ''' Anything else, SysDelete included, is a failure.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' The class either sets a fixed message and then appends runtime error text, or only appends.
    ''' ErrorMessage is read-only, so callers cannot reset this.
    ''' </summary>
    Private strErrorMsg As String   '错误信息。

    ''' <summary>
    ''' Row key. A value of -1, from ClearData or CopyFromDB, means no stored row. The methods
    ''' taking an optional key use this value when the key is omitted.
    ''' </summary>
    Private lToPersonID As Integer
    Private lMessageID As Integer
    Private strToPersonNo As String
    Private lReadFlag As Integer
    ''' <summary>
    ''' Starts as 1900-01-01 from ClearData. The insert and update statements format it as
    ''' yyyy-MM-dd HH:mm:ss.
    ''' </summary>
    Private dtReadDate As Date
    Private strSendAddr As String
    Private strSendError As String
    Private lSendCount As Integer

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
        ' Refuses a service that is not connected and keeps the one stored before, so the result
        ' has to be checked.
        If Not objSvc.DB_IsConnect Then Return False
        ' LoadFromDB, SaveToDB, Delete and both SQL builders all use this reference, so it must be
        ' set first.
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
            ' Writing the status directly skips ChangeObjStatus. This lets a caller force SaveToDB
            ' to insert (SysNew) or update (SysUpdate).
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
    Public ReadOnly Property ErrorMessage() As String
        Get
            ' Returns all text gathered so far, since failures add to it rather than start afresh
            ' each time.
            ErrorMessage = strErrorMsg
        End Get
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
            ' The key setter never calls ChangeObjStatus. A loaded object stays SysBrowse after a
            ' key change until another field changes.
            lToPersonID = lNewValue
        End Set
    End Property

    '过程:      MessageID() As Long
    '类型:      属性 - Public
    '日期:      2002-09-30
    '说明:      消息编号
    '======================================================================
    Public Property MessageID() As Integer
        Get
            MessageID = lMessageID
        End Get
        Set(ByVal lNewValue As Integer)
            ' Assigning the current value exits early, so only real changes mark the object
            ' modified. The other data setters do the same.
            If lMessageID = lNewValue Then Exit Property
            lMessageID = lNewValue
            ' SysBrowse becomes SysUpdate so the next SaveToDB writes this change. A SysNew object
            ' keeps its status.
            ChangeObjStatus()
        End Set
    End Property

    '过程:      ToPersonNo() As String
    '类型:      属性 - Public
    '日期:      2002-09-30
    '说明:      员工编号
    '======================================================================
    Public Property ToPersonNo() As String
        Get
            ToPersonNo = strToPersonNo
        End Get
        Set(ByVal sNewValue As String)
            If strToPersonNo = sNewValue Then Exit Property
            strToPersonNo = sNewValue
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

    '过程:      SendAddr() As String
    '类型:      属性 - Public
    '日期:      2002-09-30
    '说明:      发送地址
    '======================================================================
    Public Property SendAddr() As String
        Get
            SendAddr = strSendAddr
        End Get
        Set(ByVal sNewValue As String)
            If strSendAddr = sNewValue Then Exit Property
            strSendAddr = sNewValue
            ChangeObjStatus()
        End Set
    End Property

    '过程:      SendError() As String
    '类型:      属性 - Public
    '日期:      2002-09-30
    '说明:      发送错误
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

    '过程:      SendCount() As Long
    '类型:      属性 - Public
    '日期:      2002-09-30
    '说明:      发送次数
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

        ' Runtime errors jump to L1, which wipes the fields back to defaults and adds the error
        ' text.
        On Error GoTo L1

        ' With no argument, this reloads the object's own key. A cleared object has -1 there and
        ' returns False at once, with no message added.
        If lKey < 0 Then lKey = lToPersonID
        If lKey < 0 Then Return False

        LoadFromDB = False
        If G_objService.DB_IsConnect Then
            ' A missing row also makes LoadDataFromDB return False and lands at L1. Any failure
            ' after the key check therefore leaves the object cleared and in SysNew.
            If Not LoadDataFromDB(lKey) Then GoTo L1
            ' Sets the key to the requested value after the row's own ToPersonID was copied in.
            lToPersonID = lKey
            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Marks the fields as matching the stored row, so setters can later move the object to
        ' SysUpdate.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysBrowse
        Exit Function
L1:
        ClearData()
        ' Any fixed message set before the jump stays first, followed by the current error text.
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

        ' A key that differs from the held one, or an object that has been edited, is reloaded
        ' from the database. Unsaved edits are lost in that case.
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

        ' Failures jump to L2, which leaves the fields and status unchanged so the save can be
        ' retried.
        On Error GoTo L2

        If G_objService.DB_IsConnect Then '如果数据库已建立联结则..
            Dim strSQL As String
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.SysNew
                    '数据库中新加入一条记录。
                    strSQL = GetInsertSQL()
                    ' The key is not part of the insert. The value returned by DB_GetInsertID
                    ' becomes ToPersonID, and only a value above zero counts as success.
                    lToPersonID = G_objService.DB_GetInsertID(strSQL, False)
                    If lToPersonID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysBrowse
                        SaveToDB = True
                    Else
                        ' The status is still SysNew here, so retrying SaveToDB attempts the
                        ' insert again.
                        strErrorMsg = "新增数据错误!"
                        GoTo L2
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.SysUpdate
                    strSQL = GetUpdateSQL()
                    ' A failed update leaves the status at SysUpdate for a later retry.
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

                ' Reached for SysDelete or any status other than the three above.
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

        ' Errors jump to L1, which records text but keeps the object's fields.
        On Error GoTo L1

        ' No argument means the object's own key is deleted.
        If lKey < 0 Then lKey = lToPersonID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect Then '如果数据库已建立联结则..
            Dim strSQL As String
            ' Removes every MsgToPerson row with this ToPersonID.
            strSQL = "Delete From MsgToPerson Where ToPersonID= " & lKey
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
        ' Runs only after a successful delete. The object is cleared even when the deleted key was
        ' passed in and differs from its own.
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
        ' Reads only the first row returned. The recordset is closed on the normal path, on the
        ' empty path and at L0.
        On Error GoTo L0

        Dim objTmp As Recordset

        objTmp = G_objService.DB_ExecSelectSQL("Select * From MsgToPerson Where ToPersonID = " & lKey, False)
        ' An empty result returns False without a message. LoadFromDB then appends the current
        ' error text.
        If objTmp.EOF Then objTmp.Close() : LoadDataFromDB = False : Exit Function

        LoadDataFromDB = True

        ' Columns are fetched by name through the service's conversion helpers, so they must match
        ' the MsgToPerson table.
        lToPersonID = G_objService.SB_MyVal(objTmp.Fields("ToPersonID").Value)
        lMessageID = G_objService.SB_MyVal(objTmp.Fields("MessageID").Value)
        strToPersonNo = G_objService.SB_MyTrim(objTmp.Fields("ToPersonNo").Value)
        lReadFlag = G_objService.SB_MyVal(objTmp.Fields("ReadFlag").Value)
        dtReadDate = G_objService.DB_MyDate(objTmp.Fields("ReadDate").Value)
        strSendAddr = G_objService.SB_MyTrim(objTmp.Fields("SendAddr").Value)
        strSendError = G_objService.SB_MyTrim(objTmp.Fields("SendError").Value)
        lSendCount = G_objService.SB_MyVal(objTmp.Fields("SendCount").Value)
        objTmp.Close()
        Exit Function
L0:
        ' Checks for Nothing because an error can occur before DB_ExecSelectSQL returns a
        ' recordset.
        If Not objTmp Is Nothing AndAlso objTmp.State <> ObjectStateEnum.adStateClosed Then objTmp.Close()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
    End Function

    '======================================================================
    '过程:      GetUpdateSQL() As String
    '返回:      生成的SQL语句字符串.
    '类型:      函数 - Private
    '日期:      2002-09-30
    '说明:      生成更新数据表的SQL语句。
    '======================================================================
    Private Function GetUpdateSQL() As String
        ' Example: key 12, MessageID 5, ReadFlag 1, ReadDate 2003-01-05 08:30:00 and SendCount 3
        ' give Update MsgToPerson Set MessageID=5,ToPersonNo='…',ReadFlag=1,ReadDate='2003-01-05
        ' 08:30:00',SendAddr='…',SendError='…',SendCount=3 Where ToPersonID=12. The three text
        ' fields pass through SB_FormatSQLString and are quoted.
        Dim strSQL As String

        Dim strTableName As String
        strTableName = "MsgToPerson"
        strSQL = "Update " & strTableName & " Set "
        strSQL = strSQL & "MessageID=" & lMessageID & ","
        strSQL = strSQL & "ToPersonNo='" & G_objService.SB_FormatSQLString(strToPersonNo) & "',"
        strSQL = strSQL & "ReadFlag=" & lReadFlag & ","
        ' The date is written as quoted text. MM is month and mm is minutes in this pattern.
        strSQL = strSQL & "ReadDate='" & Format(dtReadDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "SendAddr='" & G_objService.SB_FormatSQLString(strSendAddr) & "',"
        strSQL = strSQL & "SendError='" & G_objService.SB_FormatSQLString(strSendError) & "',"
        strSQL = strSQL & "SendCount=" & lSendCount & ""

        ' The object's own key selects the row, so it must still hold the loaded row's key.
        strSQL = strSQL & " Where ToPersonID=" & lToPersonID

        GetUpdateSQL = strSQL
    End Function

    '======================================================================
    '过程:      GetInsertSQL() As String
    '返回:      生成的SQL语句字符串.
    '类型:      函数 - Private
    '日期:      2002-09-30
    '说明:      生成在数据表中新增记录的SQL语句。
    '======================================================================
    Private Function GetInsertSQL() As String
        ' The key column is left out because DB_GetInsertID supplies it. The column names and the
        ' values must be kept in the same order.
        Dim strSQL As String

        Dim strTableName As String
        strTableName = "MsgToPerson"
        strSQL = "Insert Into " & strTableName & " ("
        strSQL = strSQL & "MessageID,"
        strSQL = strSQL & "ToPersonNo,"
        strSQL = strSQL & "ReadFlag,"
        strSQL = strSQL & "ReadDate,"
        strSQL = strSQL & "SendAddr,"
        strSQL = strSQL & "SendError,"
        strSQL = strSQL & "SendCount"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lMessageID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strToPersonNo) & "',"
        strSQL = strSQL & lReadFlag & ","
        strSQL = strSQL & "'" & Format(dtReadDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSendAddr) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSendError) & "',"
        strSQL = strSQL & "" & lSendCount & ""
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

        ' SysNew makes the next SaveToDB an insert. Both IDs become -1, the no-record marker that
        ' the key checks look for.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysNew
        lToPersonID = -1
        lMessageID = -1
        strToPersonNo = ""
        lReadFlag = 0
        ' The string converts to a Date at run time because Option Strict is off.
        dtReadDate = "1900-01-01"
        strSendAddr = ""
        strSendError = ""
        lSendCount = 0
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
        ' Only SysBrowse moves, to SysUpdate. A SysNew object stays new so its edits go out in the
        ' insert, and SysUpdate and SysDelete stay as they are.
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
