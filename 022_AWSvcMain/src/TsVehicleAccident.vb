''' <summary>
''' Holds one vehicle accident record in memory and moves it to and from the TsVehicleAccident table
''' through G_objService, which SetService assigns and every database method here calls. A state
''' field tracks how the in-memory copy relates to the table. ClearData makes the record new with ID
''' -1, LoadFromDB marks it as matching the database, and any data setter that really changes a
''' value turns a loaded copy into an edited one. SaveToDB then picks INSERT or UPDATE from that
''' state. Callers set the service first, then load or fill properties, then save. The database
''' methods report failure by returning False and leaving text in ErrorMessage.
''' </summary>
Public Class TsVehicleAccident
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Drives SaveToDB: NEW inserts, EDIT updates, DB needs no write, and any other value is
    ''' refused. Setters move it through ChangeObjStatus, while load, save, copy and delete set it
    ''' directly.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants  '对象状态
    ''' <summary>
    ''' Known failures set a fixed message here, and the error labels then append ErrorToString(). A
    ''' row-not-found load sets no fixed message, so it can keep text from an earlier failure.
    ''' </summary>
    Private strErrorMsg As String   '错误信息

    'TsVehicleAccident data
    Private lTsVehicleAcdID As Integer '车辆事故编号 
    ''' <summary>
    ''' Text fields start as empty strings from ClearData and are filled through SB_MyTrim on load.
    ''' Both SQL builders pass each one through SB_FormatSQLString and wrap it in quotes.
    ''' </summary>
    Private strVehicleNo As String '车号 
    Private strDepartmentNo As String '部门编号 
    Private strAcdPersonNo As String '责任人编号 
    ''' <summary>
    ''' Defaults to ClearData's fixed placeholder date. Both SQL builders write it as quoted
    ''' yyyy-MM-dd HH:mm:ss text.
    ''' </summary>
    Private dtAcdDate As Date '事故日期 
    Private strAcdTime As String '事故时间 
    Private strAcdAddress As String '事故地点 
    Private strAcdType As String '事故类型 
    Private strCasualDesc As String '伤亡情况 
    Private strAcdLiability As String '责任认定 
    ''' <summary>
    ''' The five amounts and the point value are Decimal. They are loaded through SB_MyVal,
    ''' converted to text by assignment and written unquoted by both SQL builders.
    ''' </summary>
    Private cAcdPay1 As Decimal '经济损失 
    Private cAcdPay2 As Decimal '其中：修理费 
    Private cAcdPay3 As Decimal '占用设备使用费 
    Private cAcdPay4 As Decimal '补助燃油 
    Private cAcdPay5 As Decimal '误时工资 
    Private cAcdPoint As Decimal '记分 
    Private strAcdDesc As String '事故概况 
    Private strAcdNote As String '处理意见 
    ''' <summary>
    ''' Like the amounts, the two integer types default to 0, are loaded through SB_MyVal and go
    ''' into SQL unquoted.
    ''' </summary>
    Private lInnerType As Integer '内部类型 
    Private lAccidentType As Integer '事故车类型

    Public Sub New()
        ' Every new instance starts through ClearData, so it has ID -1 and state NEW until it is
        ' loaded or saved.
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' 设置数据服务器对象
    ''' </summary>
    ''' <param name="objSvc"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        ' Only a connected service replaces G_objService. On False, whatever service was assigned
        ' before stays in use by all the database methods.
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' 对象状态
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Assigns directly without ChangeObjStatus, so a caller can force a state. For
            ' example, setting EDIT on a loaded object makes the next SaveToDB issue an UPDATE
            ' even though no field changed.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' 最后错误信息
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' 车辆事故编号
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property TsVehicleAcdID() As Integer
        Get
            Return lTsVehicleAcdID
        End Get
        Set(ByVal Value As Integer)
            ' Changing the key does not call ChangeObjStatus, yet GetUpdateSQL uses it in its
            ' WHERE clause, so setting it on an edited object sends the next UPDATE to another
            ' row. -1 marks an object with no database row.
            lTsVehicleAcdID = Value
        End Set
    End Property

    ''' <summary>
    ''' 车号
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property VehicleNo() As String
        Get
            Return strVehicleNo
        End Get
        Set(ByVal Value As String)
            ' Every data setter follows this pattern: the value is stored and the state updated
            ' only when it differs, so reassigning the same value leaves a loaded object unedited.
            ' VB's <> treats Nothing and an empty string as equal, so setting Nothing on an empty
            ' field is not a change.
            If strVehicleNo <> Value Then
                strVehicleNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 部门编号
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DepartmentNo() As String
        Get
            Return strDepartmentNo
        End Get
        Set(ByVal Value As String)
            If strDepartmentNo <> Value Then
                strDepartmentNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 责任人编号
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AcdPersonNo() As String
        Get
            Return strAcdPersonNo
        End Get
        Set(ByVal Value As String)
            If strAcdPersonNo <> Value Then
                strAcdPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 事故日期
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AcdDate() As Date
        Get
            Return dtAcdDate
        End Get
        Set(ByVal Value As Date)
            ' The comparison includes the time part, so a value that differs only in its time
            ' still marks the object edited.
            If dtAcdDate <> Value Then
                dtAcdDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 事故时间
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AcdTime() As String
        Get
            Return strAcdTime
        End Get
        Set(ByVal Value As String)
            If strAcdTime <> Value Then
                strAcdTime = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 事故地点
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AcdAddress() As String
        Get
            Return strAcdAddress
        End Get
        Set(ByVal Value As String)
            If strAcdAddress <> Value Then
                strAcdAddress = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 事故类型
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AcdType() As String
        Get
            Return strAcdType
        End Get
        Set(ByVal Value As String)
            If strAcdType <> Value Then
                strAcdType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 伤亡情况
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CasualDesc() As String
        Get
            Return strCasualDesc
        End Get
        Set(ByVal Value As String)
            If strCasualDesc <> Value Then
                strCasualDesc = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 责任认定
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AcdLiability() As String
        Get
            Return strAcdLiability
        End Get
        Set(ByVal Value As String)
            If strAcdLiability <> Value Then
                strAcdLiability = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 经济损失
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AcdPay1() As Decimal
        Get
            Return cAcdPay1
        End Get
        Set(ByVal Value As Decimal)
            ' Decimal comparison is by value, so 1.0 and 1.00 count as equal and do not mark the
            ' object edited.
            If cAcdPay1 <> Value Then
                cAcdPay1 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 其中：修理费
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AcdPay2() As Decimal
        Get
            Return cAcdPay2
        End Get
        Set(ByVal Value As Decimal)
            If cAcdPay2 <> Value Then
                cAcdPay2 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 占用设备使用费
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AcdPay3() As Decimal
        Get
            Return cAcdPay3
        End Get
        Set(ByVal Value As Decimal)
            If cAcdPay3 <> Value Then
                cAcdPay3 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 补助燃油
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AcdPay4() As Decimal
        Get
            Return cAcdPay4
        End Get
        Set(ByVal Value As Decimal)
            If cAcdPay4 <> Value Then
                cAcdPay4 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 误时工资
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AcdPay5() As Decimal
        Get
            Return cAcdPay5
        End Get
        Set(ByVal Value As Decimal)
            If cAcdPay5 <> Value Then
                cAcdPay5 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 记分
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AcdPoint() As Decimal
        Get
            Return cAcdPoint
        End Get
        Set(ByVal Value As Decimal)
            If cAcdPoint <> Value Then
                cAcdPoint = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 事故概况
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AcdDesc() As String
        Get
            Return strAcdDesc
        End Get
        Set(ByVal Value As String)
            If strAcdDesc <> Value Then
                strAcdDesc = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 处理意见
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AcdNote() As String
        Get
            Return strAcdNote
        End Get
        Set(ByVal Value As String)
            If strAcdNote <> Value Then
                strAcdNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 内部类型
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property InnerType() As Integer
        Get
            Return lInnerType
        End Get
        Set(ByVal Value As Integer)
            ' Setting a value on a NEW object leaves it NEW, so it is still inserted, not updated,
            ' on save.
            If lInnerType <> Value Then
                lInnerType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 事故车类型
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AccidentType() As Integer
        Get
            Return lAccidentType
        End Get
        Set(ByVal Value As Integer)
            If lAccidentType <> Value Then
                lAccidentType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 从数据库加载数据
    ''' </summary>
    ''' <param name="lKey">索引值</param>
    ''' <returns>成功返回True,失败返回False</returns>
    ''' <remarks></remarks>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Any runtime error in the body jumps to L1, which clears the object, so a failed load
        ' leaves no half-filled record.
        On Error GoTo L1

        ' With no argument the current ID is reused; for example, an object holding ID 42 reloads
        ' row 42. A new object has ID -1, so the next check returns False at once, without
        ' clearing anything or setting a message.
        If lKey < 0 Then
            lKey = lTsVehicleAcdID
        End If

        If lKey < 0 Then Return False

        LoadFromDB = False

        ' LoadDataFromDB fills the data fields but not the ID, which is set here only after the
        ' row was found.
        If G_objService.DB_IsConnect() Then
            If LoadDataFromDB(lKey) Then
                lTsVehicleAcdID = lKey
                LoadFromDB = True
            Else
                ' A missing row adds no fixed message, but L1 still clears the object.
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' The object is marked as matching the database only on success, so later setter changes
        ' turn it into EDIT.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.lOST_DB

        Exit Function
' ClearData resets every field, sets the ID to -1 and the state to NEW. An object that held row 42
' before a failed reload therefore becomes an empty new record.
L1:
        'recover
        ClearData()

        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' 从数据库拷贝到当前对象
    ''' </summary>
    ''' <param name="lKey">索引值</param>
    ''' <returns>成功返回True,失败返回False</returns>
    ''' <remarks>主要用于对象赋值</remarks>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Fills this object from a row but leaves it NEW with ID -1, so the next SaveToDB inserts
        ' a copy as a new row instead of updating the source.
        If lKey < 0 Then
            lKey = lTsVehicleAcdID
        End If

        If lKey < 0 Then Return False

        '默认键值
        If lKey = lTsVehicleAcdID And _
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.lOST_DB Then
            ' When the key is the row this object already holds unchanged, the fields already
            ' match it, so no query runs and only the ID and state are reset. An EDIT object with
            ' the same key is reloaded instead, which drops its edits.
            lTsVehicleAcdID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.lOST_NEW
            Return True
        End If

        ' A failed load has already cleared the object through LoadFromDB's error path, and
        ' ErrorMessage holds the reason.
        If LoadFromDB(lKey) Then
            lTsVehicleAcdID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.lOST_NEW
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' 保存到数据库
    ''' </summary>
    ''' <returns>成功返回True,失败返回False</returns>
    ''' <remarks></remarks>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1

        Dim strSQL As String

        ' The state decides the statement. After either write succeeds the state becomes DB, so a
        ' second SaveToDB with no changes does nothing and returns True.
        If G_objService.DB_IsConnect() Then
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.lOST_NEW
                    strSQL = GetInsertSQL()
                    ' The new row's ID comes back from DB_GetInsertID and is stored before it is
                    ' checked. A result of 0 or less counts as failure, leaving that value in the
                    ' ID and the state NEW.
                    lTsVehicleAcdID = G_objService.DB_GetInsertID(strSQL, False)
                    If lTsVehicleAcdID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.lOST_DB
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                Case CalvoBex.SysConst.SysObjStatusConstants.lOST_EDIT
                    strSQL = GetUpdateSQL()
                    ' The UPDATE targets the row in lTsVehicleAcdID, and the state returns to DB
                    ' only when the statement reports success.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.lOST_DB
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If

                Case CalvoBex.SysConst.SysObjStatusConstants.lOST_DB
                    Return True

                ' Reached by lOST_DB2 and any other state. ChangeObjStatus leaves lOST_DB2 as it
                ' is, so such an object is never written, even after setters change it.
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
        ' Whatever fixed message was set above is followed by the text of any caught error.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' 从数据库删除
    ''' </summary>
    ''' <param name="lKey">索引值</param>
    ''' <returns>成功返回True,失败返回False</returns>
    ''' <remarks>1.若调用时不指明索引值,则删除当前对象对应的数据
    '''          2.删除成功则把对象状态置为lOST_NEW</remarks>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        ' A runtime error anywhere jumps to L1 and returns False without clearing the object.
        On Error GoTo L1

        If lKey < 0 Then
            lKey = lTsVehicleAcdID
        End If

        ' With no key on a new object (ID -1), nothing is sent to the database and a prompt
        ' message is set instead.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False

        If G_objService.DB_IsConnect() Then
            Dim strSQL As String
            ' Deletes by key only, so the row need not be the one this object holds.
            strSQL = "Delete From TsVehicleAccident Where TsVehicleAcdID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' This object's state, and below all its fields, are reset even when lKey named a
                ' different row. For example, Delete(7) on an object holding row 42 leaves it as
                ' an empty new record.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.lOST_NEW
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

        'recover
        ClearData()
        ' Reached only after a successful delete, with ClearData having set ID -1 and NEW, so a
        ' later SaveToDB would insert rather than update.
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' 数据库加载实现函数
    ''' </summary>
    ''' <param name="lKey">索引值</param>
    ''' <returns>成功返回True,失败返回False</returns>
    ''' <remarks></remarks>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        ' Called only by LoadFromDB. It fills the data fields but not the ID or state, which the
        ' caller sets after a True return.
        On Error GoTo L0

        Dim mrsTemp As ADODB.Recordset
        ' Reads every column of the row with the given key, and only the first row of the result
        ' is used.
        mrsTemp = G_objService.DB_ExecSelectSQL("Select * From TsVehicleAccident Where TsVehicleAcdID = " & lKey, False)

        ' EOF on the fresh recordset means no row has that key. It returns False without touching
        ' the fields or the message.
        If mrsTemp.EOF Then
            LoadDataFromDB = False
            mrsTemp.Close()
            Exit Function
        End If

        ' The result is set to True before the fields are copied, so an error while copying must
        ' go through L0, which returns False.
        LoadDataFromDB = True

        ' Strings pass through SB_MyTrim, the date through DB_MyDate and numbers through SB_MyVal.
        ' The two integer fields take SB_MyVal's result by implicit conversion.
        strVehicleNo = G_objService.SB_MyTrim(mrsTemp.Fields("VehicleNo").Value)
        strDepartmentNo = G_objService.SB_MyTrim(mrsTemp.Fields("DepartmentNo").Value)
        strAcdPersonNo = G_objService.SB_MyTrim(mrsTemp.Fields("AcdPersonNo").Value)
        dtAcdDate = G_objService.DB_MyDate(mrsTemp.Fields("AcdDate").Value)
        strAcdTime = G_objService.SB_MyTrim(mrsTemp.Fields("AcdTime").Value)
        strAcdAddress = G_objService.SB_MyTrim(mrsTemp.Fields("AcdAddress").Value)
        strAcdType = G_objService.SB_MyTrim(mrsTemp.Fields("AcdType").Value)
        strCasualDesc = G_objService.SB_MyTrim(mrsTemp.Fields("CasualDesc").Value)
        strAcdLiability = G_objService.SB_MyTrim(mrsTemp.Fields("AcdLiability").Value)
        cAcdPay1 = G_objService.SB_MyVal(mrsTemp.Fields("AcdPay1").Value)
        cAcdPay2 = G_objService.SB_MyVal(mrsTemp.Fields("AcdPay2").Value)
        cAcdPay3 = G_objService.SB_MyVal(mrsTemp.Fields("AcdPay3").Value)
        cAcdPay4 = G_objService.SB_MyVal(mrsTemp.Fields("AcdPay4").Value)
        cAcdPay5 = G_objService.SB_MyVal(mrsTemp.Fields("AcdPay5").Value)
        cAcdPoint = G_objService.SB_MyVal(mrsTemp.Fields("AcdPoint").Value)
        strAcdDesc = G_objService.SB_MyTrim(mrsTemp.Fields("AcdDesc").Value)
        strAcdNote = G_objService.SB_MyTrim(mrsTemp.Fields("AcdNote").Value)
        lInnerType = G_objService.SB_MyVal(mrsTemp.Fields("InnerType").Value)
        lAccidentType = G_objService.SB_MyVal(mrsTemp.Fields("AccidentType").Value)
        mrsTemp.Close()

        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The recordset is closed only when it exists and is still open, since the error can occur
        ' before the query returns or after Close.
        If Not mrsTemp Is Nothing AndAlso mrsTemp.State <> ADODB.ObjectStateEnum.adStateClosed Then mrsTemp.Close()
        Return False
    End Function

    ''' <summary>
    ''' 生成更新语句
    ''' </summary>
    ''' <returns>返回更新数据的SQL字符串</returns>
    ''' <remarks></remarks>
    Private Function GetUpdateSQL() As String
        ' Builds one UPDATE over all 19 data columns, not just the changed ones, so a save writes
        ' back every in-memory value.
        Dim strSQL As String
        Dim strValue As String

        strSQL = "Update TsVehicleAccident Set "

        ' Text values go through SB_FormatSQLString and are wrapped in single quotes. The date is
        ' formatted as yyyy-MM-dd HH:mm:ss inside quotes.
        strValue = G_objService.SB_FormatSQLString(strVehicleNo)
        strSQL = strSQL & "VehicleNo='" & strValue & "',"
        strValue = G_objService.SB_FormatSQLString(strDepartmentNo)
        strSQL = strSQL & "DepartmentNo='" & strValue & "',"
        strValue = G_objService.SB_FormatSQLString(strAcdPersonNo)
        strSQL = strSQL & "AcdPersonNo='" & strValue & "',"
        strSQL = strSQL & "AcdDate='" & Format(dtAcdDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strValue = G_objService.SB_FormatSQLString(strAcdTime)
        strSQL = strSQL & "AcdTime='" & strValue & "',"
        strValue = G_objService.SB_FormatSQLString(strAcdAddress)
        strSQL = strSQL & "AcdAddress='" & strValue & "',"
        strValue = G_objService.SB_FormatSQLString(strAcdType)
        strSQL = strSQL & "AcdType='" & strValue & "',"
        strValue = G_objService.SB_FormatSQLString(strCasualDesc)
        strSQL = strSQL & "CasualDesc='" & strValue & "',"
        strValue = G_objService.SB_FormatSQLString(strAcdLiability)
        strSQL = strSQL & "AcdLiability='" & strValue & "',"
        ' Numbers are converted to text by assignment and written without quotes; for example,
        ' cAcdPay1 = 1200.5 appends AcdPay1=1200.5 followed by a comma.
        strValue = cAcdPay1
        strSQL = strSQL & "AcdPay1=" & strValue & ","
        strValue = cAcdPay2
        strSQL = strSQL & "AcdPay2=" & strValue & ","
        strValue = cAcdPay3
        strSQL = strSQL & "AcdPay3=" & strValue & ","
        strValue = cAcdPay4
        strSQL = strSQL & "AcdPay4=" & strValue & ","
        strValue = cAcdPay5
        strSQL = strSQL & "AcdPay5=" & strValue & ","
        strValue = cAcdPoint
        strSQL = strSQL & "AcdPoint=" & strValue & ","
        strValue = G_objService.SB_FormatSQLString(strAcdDesc)
        strSQL = strSQL & "AcdDesc='" & strValue & "',"
        strValue = G_objService.SB_FormatSQLString(strAcdNote)
        strSQL = strSQL & "AcdNote='" & strValue & "',"
        strValue = lInnerType
        strSQL = strSQL & "InnerType=" & strValue & ","
        strValue = lAccidentType
        ' The last column has no trailing comma, so with ID 42 the statement ends in
        ' AccidentType=2 Where TsVehicleAcdID=42.
        strSQL = strSQL & "AccidentType=" & strValue & ""
        strSQL = strSQL & " Where TsVehicleAcdID=" & lTsVehicleAcdID
        Return strSQL
    End Function

    ''' <summary>
    ''' 生成插入语句
    ''' </summary>
    ''' <returns>返回插入数据的SQL字符串</returns>
    ''' <remarks></remarks>
    Private Function GetInsertSQL() As String
        Dim strSQL As String
        Dim strValue As String

        ' TsVehicleAcdID is left out of the column list. SaveToDB takes the new row's ID from
        ' DB_GetInsertID instead.
        strSQL = "Insert Into TsVehicleAccident ("
        strSQL = strSQL & "VehicleNo,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "AcdPersonNo,"
        strSQL = strSQL & "AcdDate,"
        strSQL = strSQL & "AcdTime,"
        strSQL = strSQL & "AcdAddress,"
        strSQL = strSQL & "AcdType,"
        strSQL = strSQL & "CasualDesc,"
        strSQL = strSQL & "AcdLiability,"
        strSQL = strSQL & "AcdPay1,"
        strSQL = strSQL & "AcdPay2,"
        strSQL = strSQL & "AcdPay3,"
        strSQL = strSQL & "AcdPay4,"
        strSQL = strSQL & "AcdPay5,"
        strSQL = strSQL & "AcdPoint,"
        strSQL = strSQL & "AcdDesc,"
        strSQL = strSQL & "AcdNote,"
        strSQL = strSQL & "InnerType,"
        strSQL = strSQL & "AccidentType"
        strSQL = strSQL & ") Values("
        ' The values must follow the 19 columns above in the same order. A new field has to be
        ' added to both lists here and also to GetUpdateSQL, LoadDataFromDB and ClearData.
        strValue = G_objService.SB_FormatSQLString(strVehicleNo)
        strSQL = strSQL & "'" & strValue & "',"
        strValue = G_objService.SB_FormatSQLString(strDepartmentNo)
        strSQL = strSQL & "'" & strValue & "',"
        strValue = G_objService.SB_FormatSQLString(strAcdPersonNo)
        strSQL = strSQL & "'" & strValue & "',"
        strSQL = strSQL & "'" & Format(dtAcdDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strValue = G_objService.SB_FormatSQLString(strAcdTime)
        strSQL = strSQL & "'" & strValue & "',"
        strValue = G_objService.SB_FormatSQLString(strAcdAddress)
        strSQL = strSQL & "'" & strValue & "',"
        strValue = G_objService.SB_FormatSQLString(strAcdType)
        strSQL = strSQL & "'" & strValue & "',"
        strValue = G_objService.SB_FormatSQLString(strCasualDesc)
        strSQL = strSQL & "'" & strValue & "',"
        strValue = G_objService.SB_FormatSQLString(strAcdLiability)
        strSQL = strSQL & "'" & strValue & "',"
        strValue = cAcdPay1
        strSQL = strSQL & strValue & ","
        strValue = cAcdPay2
        strSQL = strSQL & strValue & ","
        strValue = cAcdPay3
        strSQL = strSQL & strValue & ","
        strValue = cAcdPay4
        strSQL = strSQL & strValue & ","
        strValue = cAcdPay5
        strSQL = strSQL & strValue & ","
        strValue = cAcdPoint
        strSQL = strSQL & strValue & ","
        strValue = G_objService.SB_FormatSQLString(strAcdDesc)
        strSQL = strSQL & "'" & strValue & "',"
        strValue = G_objService.SB_FormatSQLString(strAcdNote)
        strSQL = strSQL & "'" & strValue & "',"
        strValue = lInnerType
        strSQL = strSQL & strValue & ","
        strValue = lAccidentType
        strSQL = strSQL & strValue & ""
        ' Closes the value list; with all 19 values present the statement matches the column list
        ' one for one.
        strSQL = strSQL & ")"
        Return strSQL
    End Function

    ''' <summary>
    ''' 清除对象数据
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Resets to a new, unsaved record. ID -1 and state NEW mean LoadFromDB without a key
        ' returns False and SaveToDB inserts. ErrorMessage is not cleared here.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.lOST_NEW
        lTsVehicleAcdID = -1
        strVehicleNo = ""
        strDepartmentNo = ""
        strAcdPersonNo = ""
        ' The string is implicitly converted to a Date and serves as the empty date, which the SQL
        ' builders write like any other date.
        dtAcdDate = "1900-01-01"
        strAcdTime = ""
        strAcdAddress = ""
        strAcdType = ""
        strCasualDesc = ""
        strAcdLiability = ""
        cAcdPay1 = 0
        cAcdPay2 = 0
        cAcdPay3 = 0
        cAcdPay4 = 0
        cAcdPay5 = 0
        cAcdPoint = 0
        strAcdDesc = ""
        strAcdNote = ""
        lInnerType = 0
        lAccidentType = 0
    End Sub

    ''' <summary>
    ''' 设置默认的新对象
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetDefaultNew()
        ' The constructor's single route to the default state, so new instances and cleared ones
        ' start out identical.
        ClearData()
    End Sub

    ''' <summary>
    ''' 更新对象状态
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ChangeObjStatus()
        ' NEW stays NEW so an unsaved record still inserts, and EDIT stays EDIT. Only DB becomes
        ' EDIT, so SaveToDB issues an UPDATE. With no Case Else, any other state is left
        ' unchanged.
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.lOST_NEW  '新增状态 不变

            Case CalvoBex.SysConst.SysObjStatusConstants.lOST_EDIT '已修改 不变

            Case CalvoBex.SysConst.SysObjStatusConstants.lOST_DB   '数据库状态 转化为修改状态
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.lOST_EDIT

            Case CalvoBex.SysConst.SysObjStatusConstants.lOST_DB2   '锁定状态 不变

        End Select
    End Sub

End Class
