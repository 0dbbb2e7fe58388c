' Holds one SysWarningForm row in memory and moves it to and from the database through the shared
' service object, using a status value to track whether the in-memory copy is new, edited or
' matches the stored row. SetService must supply a connected service before any load, save or
' delete, because every database method goes through G_objService. LoadFromDB fills the fields and
' marks the object Saved, after which a property setter moves it to Changed when a value really
' differs. SaveToDB then issues an INSERT for New, an UPDATE for Changed and nothing for Saved.
' CopyFromDB turns a stored row back into a New one so the next save inserts a duplicate, while
' Delete and any failed load blank the object through ClearData. Failures are reported by a False
' return plus text appended to ErrorMessage.
Imports CalvoBex
Imports ADODB


Public Class SysWarningForm
    Inherits SysBaseCargo

    '========================================================================
    '定义内部变量

    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants   '对象状态。
    '此状态体现:
    '1、对象状态
    '2、上次进行的数据库操作.
    '   具体参见:SysObjStatusConstants枚举定义.

    Private strErrorMsg As String   '类错误定义
    '------------------------------------------------------------------------------

    Private lWarningFormID As Integer           ''警报ID: WarningFormID
    ''' <summary>
    ''' The fields from here down map one to one onto SysWarningForm columns of the same names;
    ''' LoadDataFromDB, GetUpdateSQL, GetInsertSQL and ClearData each list every one of them, so a
    ''' new column has to be added in all four places.
    ''' </summary>
    Private strProjectNo As String           ''项目号: ProjectNo
    Private lWarningFormType As Integer           ''类型: WarningFormType
    Private strWarningFormName As String           ''警报名称: WarningFormName
    Private strWarningFormCode As String           ''警报代码: WarningFormCode
    Private lWarningFormStatus As Integer           ''警报状态:未处理、己处理、已处理继续预警、不处理: WarningFormStatus
    Private lWarningFormLevel As Integer           ''警报级别: WarningFormLevel
    ''' <summary>
    ''' Date fields hold 1900-01-01 after ClearData, and that value is written to the database as
    ''' '1900-01-01 00:00:00' if the caller never sets them.
    ''' </summary>
    Private dtAcdHappenDate As Date              ''事故发生时间: AcdHappenDate
    Private strHandlerPersonNo As String           ''处理人: HandlerPersonNo
    Private dtHandlerDate As Date              ''处理时间: HandlerDate
    Private strHandlerNote As String           ''处理情况: HandlerNote
    Private strWarningFormNote As String           ''警报描述: WarningFormNote
    Private strMakingPersonNo As String           ''录入人: MakingPersonNo
    Private dtMakingDate As Date              ''录入时间: MakingDate
    Private strLastPersonNo As String           ''最后修改人: LastPersonNo
    Private dtLastDate As Date              ''最后修改时间: LastDate
    Private strWareHouseNo As String           ''仓库编号: WareHouseNo


    '------------------------------------------------------------------------
    '========================================================================

    Public Sub New()
        ' Starting from ClearData makes a fresh object New with ID -1, so LoadFromDB() or Delete()
        ' without a key will refuse to act until an ID is set or passed.
        SetDefaultNew()
    End Sub

    '------------------------------------------------------------------------
    '以下是处理对象公共方法


    ' 设置业务处理使用的通讯对象，必须在履行任何操作之前设置。
    ' 启动时，初始化阶段设置
    Public Function SetService(ByVal objSvc As SysServer) As Boolean

        ' When the service is not connected, False is returned and any service set earlier stays
        ' in place.
        If objSvc.DB_IsConnect Then

            G_objService = objSvc

            Return True

        Else

            Return False

        End If

    End Function

    '------------------------------------------
    ' 属性：ObjStatus
    Property ObjStatus As CalvoBex.SysConst.SysObjStatusConstants
        ' 获取当前的业务对象状态
        Get
            Return lObjStatus
        End Get

        ' 设置当前的业务对象状态
        Set(ByVal vNewValue As CalvoBex.SysConst.SysObjStatusConstants)
            ' Assigning the status directly bypasses ChangeObjStatus; for example, setting Saved
            ' on an edited object makes SaveToDB return True without writing anything.
            If lObjStatus <> vNewValue Then lObjStatus = vNewValue
        End Set
    End Property

    '------------------------------------------
    ' 属性：ErrorMessage
    Property ErrorMessage As String
        ' 获取类错误定义
        Get
            Return strErrorMsg
        End Get

        ' 设置类错误定义
        Set(ByVal vNewValue As String)
            ' ClearData does not touch the error text and the failure paths append to it, so this
            ' setter is the way to reset the accumulated text between calls.
            strErrorMsg = vNewValue
        End Set
    End Property


    '------------------------------------------------------------------------
    '------------------------------------------------------------------------
    '业务对象属性以及相关操作
    '------------------------------------------------------------------------
    '------------------------------------------------------------------------

    Property WarningFormID As Integer
        ' 获取当前的业务对象属性值：警报ID: WarningFormID
        Get
            Return lWarningFormID
        End Get

        Set(ByVal vNewValue As Integer)
            ' Unlike the other setters, changing the ID does not mark the object Changed, so on
            ' its own it will not cause SaveToDB to write.
            lWarningFormID = vNewValue
        End Set

    End Property

    Property ProjectNo As String
        ' 获取当前的业务对象属性值：项目号: ProjectNo
        Get
            Return strProjectNo
        End Get

        Set(ByVal vNewValue As String)
            ' Comparing before assigning means that re-setting the same value leaves a Saved
            ' object Saved; a different value goes through ChangeObjStatus, which only switches
            ' Saved to Changed.
            If strProjectNo <> vNewValue Then
                strProjectNo = vNewValue
                ChangeObjStatus()
            End If
        End Set

    End Property

    Property WarningFormType As Integer
        ' 获取当前的业务对象属性值：类型: WarningFormType
        Get
            Return lWarningFormType
        End Get

        Set(ByVal vNewValue As Integer)
            If lWarningFormType <> vNewValue Then
                lWarningFormType = vNewValue
                ChangeObjStatus()
            End If
        End Set

    End Property

    Property WarningFormName As String
        ' 获取当前的业务对象属性值：警报名称: WarningFormName
        Get
            Return strWarningFormName
        End Get

        Set(ByVal vNewValue As String)
            If strWarningFormName <> vNewValue Then
                strWarningFormName = vNewValue
                ChangeObjStatus()
            End If
        End Set

    End Property

    Property WarningFormCode As String
        ' 获取当前的业务对象属性值：警报代码: WarningFormCode
        Get
            Return strWarningFormCode
        End Get

        Set(ByVal vNewValue As String)
            If strWarningFormCode <> vNewValue Then
                strWarningFormCode = vNewValue
                ChangeObjStatus()
            End If
        End Set

    End Property

    Property WarningFormStatus As Integer
        ' 获取当前的业务对象属性值：警报状态:未处理、己处理、已处理继续预警、不处理: WarningFormStatus
        Get
            Return lWarningFormStatus
        End Get

        Set(ByVal vNewValue As Integer)
            If lWarningFormStatus <> vNewValue Then
                lWarningFormStatus = vNewValue
                ChangeObjStatus()
            End If
        End Set

    End Property

    Property WarningFormLevel As Integer
        ' 获取当前的业务对象属性值：警报级别: WarningFormLevel
        Get
            Return lWarningFormLevel
        End Get

        Set(ByVal vNewValue As Integer)
            If lWarningFormLevel <> vNewValue Then
                lWarningFormLevel = vNewValue
                ChangeObjStatus()
            End If
        End Set

    End Property

    Property AcdHappenDate As Date
        ' 获取当前的业务对象属性值：事故发生时间: AcdHappenDate
        Get
            Return dtAcdHappenDate
        End Get

        Set(ByVal vNewValue As Date)
            ' Dates compare as exact instants, so a value that differs only in seconds still marks
            ' the object Changed.
            If dtAcdHappenDate <> vNewValue Then
                dtAcdHappenDate = vNewValue
                ChangeObjStatus()
            End If
        End Set

    End Property

    Property HandlerPersonNo As String
        ' 获取当前的业务对象属性值：处理人: HandlerPersonNo
        Get
            Return strHandlerPersonNo
        End Get

        Set(ByVal vNewValue As String)
            If strHandlerPersonNo <> vNewValue Then
                strHandlerPersonNo = vNewValue
                ChangeObjStatus()
            End If
        End Set

    End Property

    Property HandlerDate As Date
        ' 获取当前的业务对象属性值：处理时间: HandlerDate
        Get
            Return dtHandlerDate
        End Get

        Set(ByVal vNewValue As Date)
            If dtHandlerDate <> vNewValue Then
                dtHandlerDate = vNewValue
                ChangeObjStatus()
            End If
        End Set

    End Property

    Property HandlerNote As String
        ' 获取当前的业务对象属性值：处理情况: HandlerNote
        Get
            Return strHandlerNote
        End Get

        Set(ByVal vNewValue As String)
            If strHandlerNote <> vNewValue Then
                strHandlerNote = vNewValue
                ChangeObjStatus()
            End If
        End Set

    End Property

    Property WarningFormNote As String
        ' 获取当前的业务对象属性值：警报描述: WarningFormNote
        Get
            Return strWarningFormNote
        End Get

        Set(ByVal vNewValue As String)
            If strWarningFormNote <> vNewValue Then
                strWarningFormNote = vNewValue
                ChangeObjStatus()
            End If
        End Set

    End Property

    Property MakingPersonNo As String
        ' 获取当前的业务对象属性值：录入人: MakingPersonNo
        Get
            Return strMakingPersonNo
        End Get

        Set(ByVal vNewValue As String)
            If strMakingPersonNo <> vNewValue Then
                strMakingPersonNo = vNewValue
                ChangeObjStatus()
            End If
        End Set

    End Property

    Property MakingDate As Date
        ' 获取当前的业务对象属性值：录入时间: MakingDate
        Get
            Return dtMakingDate
        End Get

        Set(ByVal vNewValue As Date)
            If dtMakingDate <> vNewValue Then
                dtMakingDate = vNewValue
                ChangeObjStatus()
            End If
        End Set

    End Property

    Property LastPersonNo As String
        ' 获取当前的业务对象属性值：最后修改人: LastPersonNo
        Get
            Return strLastPersonNo
        End Get

        Set(ByVal vNewValue As String)
            If strLastPersonNo <> vNewValue Then
                strLastPersonNo = vNewValue
                ChangeObjStatus()
            End If
        End Set

    End Property

    Property LastDate As Date
        ' 获取当前的业务对象属性值：最后修改时间: LastDate
        Get
            Return dtLastDate
        End Get

        Set(ByVal vNewValue As Date)
            If dtLastDate <> vNewValue Then
                dtLastDate = vNewValue
                ChangeObjStatus()
            End If
        End Set

    End Property

    Property WareHouseNo As String
        ' 获取当前的业务对象属性值：仓库编号: WareHouseNo
        Get
            Return strWareHouseNo
        End Get

        Set(ByVal vNewValue As String)
            If strWareHouseNo <> vNewValue Then
                strWareHouseNo = vNewValue
                ChangeObjStatus()
            End If
        End Set

    End Property


    '------------------------------------------------------------------------
    '------------------------------------------------------------------------
    '以下是处理对象数据库操作等方法
    '------------------------------------------------------------------------
    '------------------------------------------------------------------------

    '从数据库中读取指定的数据，到对象中。
    '如果没有指定要读取的KEY，则用对象的KEY进行读取，如果对象的KEY有设置的话。
    Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        On Error GoTo L1

        Dim bRet As Boolean

        ' The default of -1 means "use the key this object already holds".
        If lKey < 0 Then
            lKey = lWarningFormID
        End If

        ' If neither key is usable, the function returns the default False without clearing the
        ' fields or setting any error text.
        If lKey < 0 Then
            Exit Function
        End If

        bRet = False

        If G_objService.DB_IsConnect() Then

            If LoadDataFromDB(lKey) Then
                lWarningFormID = lKey
                bRet = True
            Else
                ' A missing row jumps to the same exit as a real error, so the object is blanked
                ' in both cases.
                GoTo L1
            End If

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Marking the object Saved here is what lets later property changes switch it to Changed,
        ' so that SaveToDB issues an UPDATE.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Saved

        LoadFromDB = bRet

        Exit Function

L1:
        ' A failed load discards what the object held before: an edited object for row 42 that
        ' calls LoadFromDB(7) for a missing row ends up blank and New with ID -1.
        ClearData()

        ' Error text is appended, not replaced, so messages from earlier failures remain in front
        ' of this one.
        strErrorMsg = strErrorMsg & ErrorToString()

        Return False

    End Function

    ' 使用Load过的数据在不同的数据库中创建新的数据
    Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        If lKey < 0 Then
            lKey = lWarningFormID
        End If

        ' With no usable key, this returns the default False and leaves the object untouched.
        If lKey < 0 Then
            Exit Function
        End If

        '判断当前的对象中的数据的KEY是否为指定的KEY
        Dim bSameKey As Boolean = lKey = lWarningFormID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Saved

        ' Only an unedited object already loaded with this key takes the shortcut; an object in
        ' the Changed state with the same key falls through to a reload, which discards its
        ' unsaved edits.
        If bSameKey Then
            '如是，则只考虑将状态从已更新改变为未更新
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_New
            ' The ID is set to -1 here too; GetInsertSQL omits it and SaveToDB sets the new one.
            lWarningFormID = -1
            Return True
        Else
            '如果不是，则从数据库中读取数据（此时的对象状态将发生变化，变得与数据库一致）
            Dim bLoadOK As Boolean = LoadFromDB(lKey)
            If bLoadOK Then
                '有数据，成功
                '将关键ID设定为-1
                lWarningFormID = -1
                '同时将对象状态确定为未更新
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_New
                Return True
            Else
                '没有数据或者错误，失败。
                Return False
            End If
        End If


    End Function

    '将对象提交到数据库（即Update或者Insert，而不是Commit）
    Function SaveToDB() As Boolean

        On Error GoTo L1

        Dim bRet As Boolean


        If G_objService.DB_IsConnect() Then

            Dim strSQL As String

            ' The status decides the SQL: New leads to an INSERT, Changed to an UPDATE keyed on
            ' WarningFormID, and Saved leads to no statement at all.
            Select Case lObjStatus

                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_New

                    strSQL = GetInsertSQL()
                    ' The returned value overwrites the ID even when the insert fails, so after a
                    ' failure the ID holds that non-positive value while the status stays New.
                    lWarningFormID = G_objService.DB_GetInsertID(strSQL, False)
                    If lWarningFormID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Saved
                        bRet = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Changed

                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Saved
                        bRet = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If

                ' An already saved object counts as success, so calling SaveToDB twice writes only
                ' once.
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Saved

                    bRet = True

                ' Any other status, such as Copied, is refused, because neither SQL builder
                ' applies to it.
                Case Else

                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1

            End Select

        Else

            strErrorMsg = "没有数据库联结!"
            GoTo L1

        End If


        SaveToDB = bRet

        Exit Function

L1:
        ' The fixed message set above comes first and the current runtime error text is appended
        ' after it.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False


    End Function

    '根据指定的键值删除数据
    Function Delete(Optional ByVal lKey As Integer = -1) As Boolean

        On Error GoTo L1

        Dim bRet As Boolean

        If lKey < 0 Then
            lKey = lWarningFormID
        End If

        ' Unlike LoadFromDB, a missing key here sets an error message before returning False.
        If lKey < 0 Then
            strErrorMsg = "请输入编号!"
            Return False
        End If


        bRet = False

        If G_objService.DB_IsConnect() Then

            '-删除指定的数据库记录----------------------------

            Dim strSQL As String

            '-- 删除SysWarningForm数据--------------------------

            strSQL = "Delete From SysWarningForm Where WarningFormID= " & lKey

            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' The status is set to New here, and ClearData below resets everything else, so a
                ' reused object will be inserted rather than updated.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_New
                bRet = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If


            bRet = True

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1

        End If

        ' The object is blanked even when an explicit key for a different row was passed: an
        ' object holding row 42 that calls Delete(7) removes row 7 and loses its own data.
        ClearData()
        Delete = bRet

        Exit Function

L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function

    '----------------------------------------------------
    '--------------- Private function -------------------
    '----------------------------------------------------

    '从数据库中读取指定的数据
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

        On Error GoTo L0

        Dim rsData As Recordset
        Dim bRet As Boolean


        ' The key is concatenated as a number, so only the row whose WarningFormID equals lKey can
        ' be returned.
        rsData = G_objService.DB_ExecSelectSQL("Select * From SysWarningForm Where WarningFormID = " & lKey, False)


        ' With no matching row, the recordset is closed and the function returns the default
        ' False, which LoadFromDB treats as a failure.
        If rsData.EOF Then
            bRet = False
            rsData.Close()
            Exit Function
        End If

        bRet = True

        ' Each column goes through the service's conversion helpers before being stored; the ID is
        ' also read back from the row instead of being taken from lKey.
        lWarningFormID = CInt(G_objService.SB_MyVal(rsData.Fields("WarningFormID").Value))
        strProjectNo = G_objService.SB_MyTrim(rsData.Fields("ProjectNo").Value)
        lWarningFormType = CInt(G_objService.SB_MyVal(rsData.Fields("WarningFormType").Value))
        strWarningFormName = G_objService.SB_MyTrim(rsData.Fields("WarningFormName").Value)
        strWarningFormCode = G_objService.SB_MyTrim(rsData.Fields("WarningFormCode").Value)
        lWarningFormStatus = CInt(G_objService.SB_MyVal(rsData.Fields("WarningFormStatus").Value))
        lWarningFormLevel = CInt(G_objService.SB_MyVal(rsData.Fields("WarningFormLevel").Value))
        dtAcdHappenDate = G_objService.DB_MyDate(rsData.Fields("AcdHappenDate").Value)
        strHandlerPersonNo = G_objService.SB_MyTrim(rsData.Fields("HandlerPersonNo").Value)
        dtHandlerDate = G_objService.DB_MyDate(rsData.Fields("HandlerDate").Value)
        strHandlerNote = G_objService.SB_MyTrim(rsData.Fields("HandlerNote").Value)
        strWarningFormNote = G_objService.SB_MyTrim(rsData.Fields("WarningFormNote").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsData.Fields("MakingPersonNo").Value)
        dtMakingDate = G_objService.DB_MyDate(rsData.Fields("MakingDate").Value)
        strLastPersonNo = G_objService.SB_MyTrim(rsData.Fields("LastPersonNo").Value)
        dtLastDate = G_objService.DB_MyDate(rsData.Fields("LastDate").Value)
        strWareHouseNo = G_objService.SB_MyTrim(rsData.Fields("WareHouseNo").Value)


        LoadDataFromDB = bRet

        rsData.Close()
        Exit Function

L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The recordset is closed only if the failure happened after it was opened, because the
        ' error can also occur in the select call itself.
        If Not rsData Is Nothing AndAlso rsData.State = ADODB.ObjectStateEnum.adStateOpen Then rsData.Close()
        Return False

    End Function


    '获取Update的SQL语句. 
    '因为AddNew和SaveToDB时都要用到，故抽出来。
    Friend Function GetUpdateSQL() As String

        Dim strSQL As String

        ' Every column except the key is rewritten, not only the ones that changed; for example, a
        ' type of 3 becomes "WarningFormType=3,".
        strSQL = "Update SysWarningForm Set "
        strSQL = strSQL & "ProjectNo='" & G_objService.SB_FormatSQLString(strProjectNo) & "',"
        strSQL = strSQL & "WarningFormType=" & lWarningFormType & ","
        strSQL = strSQL & "WarningFormName='" & G_objService.SB_FormatSQLString(strWarningFormName) & "',"
        strSQL = strSQL & "WarningFormCode='" & G_objService.SB_FormatSQLString(strWarningFormCode) & "',"
        strSQL = strSQL & "WarningFormStatus=" & lWarningFormStatus & ","
        strSQL = strSQL & "WarningFormLevel=" & lWarningFormLevel & ","
        ' Dates are written as quoted text in the fixed pattern yyyy-MM-dd HH:mm:ss, so an unset
        ' date becomes '1900-01-01 00:00:00'.
        strSQL = strSQL & "AcdHappenDate='" & Format(dtAcdHappenDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "HandlerPersonNo='" & G_objService.SB_FormatSQLString(strHandlerPersonNo) & "',"
        strSQL = strSQL & "HandlerDate='" & Format(dtHandlerDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "HandlerNote='" & G_objService.SB_FormatSQLString(strHandlerNote) & "',"
        strSQL = strSQL & "WarningFormNote='" & G_objService.SB_FormatSQLString(strWarningFormNote) & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LastPersonNo='" & G_objService.SB_FormatSQLString(strLastPersonNo) & "',"
        strSQL = strSQL & "LastDate='" & Format(dtLastDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "WareHouseNo='" & G_objService.SB_FormatSQLString(strWareHouseNo) & "'"

        ' The row is chosen by the in-memory ID, so the object must hold the key it was loaded
        ' with for the UPDATE to reach that row.
        strSQL = strSQL & " Where WarningFormID=" & lWarningFormID

        GetUpdateSQL = strSQL

    End Function

    ' 获取Insert的SQL语句.
    ' 因为有时会从Temp表中计算转入，故提取此函数；同时，因为SaveToDB处理时也会用到，故抽出来。
    Friend Function GetInsertSQL() As String

        Dim strSQL As String

        ' WarningFormID is not in the column list; the database assigns it, and SaveToDB reads it
        ' back through DB_GetInsertID.
        strSQL = "Insert Into SysWarningForm ("

        strSQL = strSQL & "ProjectNo,"
        strSQL = strSQL & "WarningFormType,"
        strSQL = strSQL & "WarningFormName,"
        strSQL = strSQL & "WarningFormCode,"
        strSQL = strSQL & "WarningFormStatus,"
        strSQL = strSQL & "WarningFormLevel,"
        strSQL = strSQL & "AcdHappenDate,"
        strSQL = strSQL & "HandlerPersonNo,"
        strSQL = strSQL & "HandlerDate,"
        strSQL = strSQL & "HandlerNote,"
        strSQL = strSQL & "WarningFormNote,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "LastPersonNo,"
        strSQL = strSQL & "LastDate,"
        strSQL = strSQL & "WareHouseNo"

        strSQL = strSQL & ") Values("

        ' The values must follow the same order as the 16 columns listed above; numbers are left
        ' unquoted, while text and dates are quoted.
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strProjectNo) & "',"
        strSQL = strSQL & lWarningFormType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWarningFormName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWarningFormCode) & "',"
        strSQL = strSQL & lWarningFormStatus & ","
        strSQL = strSQL & lWarningFormLevel & ","
        strSQL = strSQL & "'" & Format(dtAcdHappenDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHandlerPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtHandlerDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHandlerNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWarningFormNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLastPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtLastDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWareHouseNo) & "'"

        strSQL = strSQL & ")"

        GetInsertSQL = strSQL

    End Function

    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        ' The status, the 16 row fields and the -1 ID sentinel are reset, but the service and the
        ' error text are left as they were.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_New
        lWarningFormID = -1
        strProjectNo = ""
        lWarningFormType = 0
        strWarningFormName = ""
        strWarningFormCode = ""
        lWarningFormStatus = 0
        lWarningFormLevel = 0
        dtAcdHappenDate = CDate("1900-01-01")
        strHandlerPersonNo = ""
        dtHandlerDate = CDate("1900-01-01")
        strHandlerNote = ""
        strWarningFormNote = ""
        strMakingPersonNo = ""
        dtMakingDate = CDate("1900-01-01")
        strLastPersonNo = ""
        dtLastDate = CDate("1900-01-01")
        strWareHouseNo = ""

    End Sub

    '建构式设定默认值，使初始化完成时是空白对象
    Private Sub SetDefaultNew()

        ClearData()
    End Sub

    ''' <summary>
    ''' Only a Saved object changes state here, becoming Changed; a New object stays New so that it
    ''' is still inserted, and Changed or Copied objects are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()

        Select Case lObjStatus

            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_New
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Changed
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Saved
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Changed
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Copied
        End Select

    End Sub

End Class
