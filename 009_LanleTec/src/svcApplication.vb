' Holds one row of the svcApplication table, pairing an old and a new value with applicant and
' confirmer numbers and dates, and reads and writes it through the server object given to
' SetService. The status cycle matches SvcBillingInfo: setters call ChangeObjStatus to turn
' INITIAL into UPDATE, ClearData gives a blank NEW record with ID -1, and SaveToDB chooses insert,
' update or nothing from the status. Reads go through a DataTable inside Try/Catch. Load failures
' go to the server's debug log, not ErrorMessage, while SaveToDB and Delete put their messages or
' the exception text into ErrorMessage.
Imports CalvoBex.SysConst

Public Class svcApplication
    Inherits CalvoBex.SysBaseCargo

#Region "内部变量定义"

    Private lObjStatus As SysObjStatusConstants  'Object状态
    ''' <summary>
    ''' SaveToDB and Delete replace this text with their own message or the exception message.
    ''' LoadFromDB failures leave it as it was.
    ''' </summary>
    Private strErrorMsg As String
    ''' <summary>
    ''' Database key. ClearData sets -1 for no row, and a negative key makes the methods that
    ''' default to it return False.
    ''' </summary>
    Private lApplicationID As Integer '新加ID
    Private lOHtype As Integer '客户类型:1客户,2供应商
    Private strFieldtype As String '字段类型:1客户名称,2客户账号
    Private strOldvalue As String '原数值
    Private strNewvalue As String '新数值
    Private strApplyPerSonNo As String '申请人编号
    Private dtApplyDate As Date '申请时间
    Private strconfirmPerSonNO As String '审核人编号
    Private dtconfirmDate As Date '审核时间
    Private strmasterCode As String '数据库Code 

#End Region

    ''' <summary>
    ''' Starts as a cleared NEW record through SetDefaultNew.
    ''' </summary>
    Public Sub New()
        Call SetDefaultNew()
    End Sub

#Region "属性定义"

    ''' <summary>
    ''' As in SvcBillingInfo, the server is kept only when connected. No method in this class tests
    ''' the connection again.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect = True Then
            Me.G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function


    ''' <summary>
    ''' 对象状态。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal value As SysObjStatusConstants)
            If lObjStatus <> value Then
                lObjStatus = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' 获得这个类的错误消息。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property
    ''' <summary>
    ''' 设置或获取申请ID
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ApplicationID() As Integer
        Get
            ApplicationID = lApplicationID
        End Get
        Set(ByVal value As Integer)
            ' Does not mark the object changed. It picks the row used by a parameterless
            ' LoadFromDB, CopyFromDB or Delete, and the WHERE key of GetUpdateSQL.
            lApplicationID = value
        End Set
    End Property
    ''' <summary>
    ''' 设置或获取客户类型:1客户,2供应商.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property OHtype() As Integer
        Get
            OHtype = lOHtype
        End Get
        Set(ByVal value As Integer)
            If lOHtype <> value Then
                lOHtype = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    '''设置或获取字段类型:1客户名称,2客户账号 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Fieldtype() As String
        Get
            Fieldtype = strFieldtype
        End Get
        Set(ByVal value As String)
            ' Held as text, so both SQL builders write it in quotes, whereas OHtype is written as
            ' a bare number.
            If strFieldtype <> value Then
                strFieldtype = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' 设置或获取原数值
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Oldvalue() As String
        Get
            Oldvalue = strOldvalue
        End Get
        Set(ByVal value As String)
            If strOldvalue <> value Then
                strOldvalue = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' 设置或获取新数值
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Newvalue() As String
        Get
            Newvalue = strNewvalue
        End Get
        Set(ByVal value As String)
            If strNewvalue <> value Then
                strNewvalue = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' 设置或获取申请人编号
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ApplyPerSonNo() As String
        Get
            ApplyPerSonNo = strApplyPerSonNo
        End Get
        Set(ByVal value As String)
            If strApplyPerSonNo <> value Then
                strApplyPerSonNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' 设置或获取申请时间
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ApplyDate() As Date
        Get
            ApplyDate = dtApplyDate
        End Get
        Set(ByVal value As Date)
            If dtApplyDate <> value Then
                dtApplyDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' 设置或获取审核人编号
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property confirmPerSonNO() As String
        Get
            confirmPerSonNO = strconfirmPerSonNO
        End Get
        Set(ByVal value As String)
            If strconfirmPerSonNO <> value Then
                strconfirmPerSonNO = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' 设置或获取审核时间 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property confirmDate() As Date
        Get
            confirmDate = dtconfirmDate
        End Get
        Set(ByVal value As Date)
            If dtconfirmDate <> value Then
                dtconfirmDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    '''  设置或获取数据库Code 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property masterCode() As String
        Get
            masterCode = strmasterCode
        End Get
        Set(ByVal value As String)
            If strmasterCode <> value Then
                strmasterCode = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "公用方法"

    ''' <summary>
    ''' Has no connection check or error handler of its own; LoadDataFromDB catches exceptions and
    ''' returns False. On failure ClearData leaves a blank NEW record, and ErrorMessage is not set.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        '从DB获取数值，设置初始状态
        If lKey < 0 Then '装入没有指明编号，采用对象内部编号
            lKey = lApplicationID
        End If
        If lKey < 0 Then '如果没有指明编号
            Return False
        End If
        If LoadDataFromDB(lKey) Then '装入成功
            lApplicationID = lKey
            ' Loading sets the status to INITIAL. A SaveToDB right after a load writes nothing
            ' unless a property changed, and the CopyFromDB shortcut applies.
            lObjStatus = SysObjStatusConstants.SYS_OBJ_STATUS_INITIAL
            LoadFromDB = True
        Else
            ' Clearing also drops the ID to -1, so the object no longer refers to the key it held.
            Call ClearData()
            LoadFromDB = False
        End If
    End Function
    ''' <summary>
    ''' Same flow as in SvcBillingInfo: the result keeps the fields, with ID -1 and status NEW, so
    ''' SaveToDB inserts a new row. An edited (UPDATE) object is reloaded first and loses its
    ''' unsaved edits, and a failed load leaves it cleared.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        '从DB装入对象并准备新增一个相似对象
        If lKey < 0 Then '装入没有指明编号，采用对象内部编号
            lKey = lApplicationID
        End If
        If lKey < 0 Then '如果没有指明编号
            Return False
        End If
        ' When the key is this object's own row and its data is saved and unchanged, memory
        ' already matches the database, so it is not read again. As on the reload path, the ID is
        ' cleared and the status changes.
        If lKey = lApplicationID And lObjStatus = SysObjStatusConstants.SYS_OBJ_STATUS_INITIAL Then
            lApplicationID = -1
            lObjStatus = SysObjStatusConstants.SYS_OBJ_STATUS_NEW
            CopyFromDB = True
        Else
            If LoadFromDB(lKey) = True Then
                lApplicationID = -1
                lObjStatus = SysObjStatusConstants.SYS_OBJ_STATUS_NEW
                CopyFromDB = True
            Else
                CopyFromDB = False
            End If
        End If
    End Function

    ''' <summary>
    ''' Runs without a connection check. Each failure, whether a returned error or an exception,
    ''' returns False and leaves the status as it was; an exception replaces ErrorMessage with its
    ''' message. No number is generated here: the insert writes the fields as they were set.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        Dim strSQLCmd As String = String.Empty
        Try
            Select Case lObjStatus
                Case SysObjStatusConstants.SYS_OBJ_STATUS_NEW 'NEW
                    strSQLCmd = GetInsertSQL()
                    ' The key returned by the insert becomes the ID. Zero or less counts as
                    ' failure; that value stays stored and the status stays NEW, so a retry
                    ' inserts again.
                    lApplicationID = G_objService.DB_GetInsertID(strSQLCmd, False)
                    If lApplicationID > 0 Then
                        lObjStatus = SysObjStatusConstants.SYS_OBJ_STATUS_INITIAL
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        SaveToDB = False
                    End If
                Case SysObjStatusConstants.SYS_OBJ_STATUS_UPDATE
                    strSQLCmd = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQLCmd, False) Then
                        lObjStatus = SysObjStatusConstants.SYS_OBJ_STATUS_INITIAL
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        SaveToDB = False
                    End If
                Case SysObjStatusConstants.SYS_OBJ_STATUS_INITIAL
                    SaveToDB = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    SaveToDB = False
            End Select
        Catch ex As Exception
            strErrorMsg = ex.Message
            SaveToDB = False
        End Try
    End Function

    ''' <summary>
    ''' Loads the row first to confirm it exists, which overwrites the fields; a missing row returns
    ''' False with the ID and status unchanged. If the delete statement fails or throws, the object
    ''' keeps the loaded row's data, key and INITIAL status, matching the row still stored. On
    ''' success it is cleared to a blank NEW record.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        '删除指定编号的数据
        Dim strSQLCmd As String = String.Empty
        If lKey < 0 Then '没有指明编号，采用对象内部编号
            lKey = lApplicationID
        End If
        If lKey < 0 Then '没有指明编号
            strErrorMsg = "请输入删除编号!"
            Return False
        End If
        If Not LoadDataFromDB(lKey) Then '装入失败，数据可能不存在
            strErrorMsg = "LoadDataFromDB错误!"
            Return False
        End If
        ' The key and status follow the loaded row, so the fields always belong to the key held.
        lApplicationID = lKey
        lObjStatus = SysObjStatusConstants.SYS_OBJ_STATUS_INITIAL
        strSQLCmd = "Delete From svcApplication Where ApplicationID= " & lKey
        Try
            If G_objService.DB_ExecUpdateSQL(strSQLCmd, False) Then
                lObjStatus = SysObjStatusConstants.SYS_OBJ_STATUS_NEW
                Call ClearData()
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                Delete = False
            End If
        Catch ex As Exception
            strErrorMsg = ex.Message
            Delete = False
        End Try
    End Function
#End Region

#Region "内部方法"

    ''' <summary>
    ''' Runs the select into a DataTable. Nothing or zero rows returns False with the fields
    ''' untouched. It reads only row 0 and sets neither the ID nor the status. An exception during
    ''' the read is logged through Sys_WriteDebug under this method's name and returns False, and
    ''' fields read before it keep their new values.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Try
            Dim rs As Data.DataTable = G_objService.DB_ExecSelectSQLTable("Select * From svcApplication Where ApplicationID= " & lKey, False)
            If rs Is Nothing Then
                Return False
            End If
            If rs.Rows.Count = 0 Then
                Return False
            End If
            lOHtype = G_objService.SB_MyVal(rs.Rows(0)("OHtype"))
            strFieldtype = G_objService.SB_MyTrim(rs.Rows(0)("Fieldtype"))
            strOldvalue = G_objService.SB_MyTrim(rs.Rows(0)("Oldvalue"))
            strNewvalue = G_objService.SB_MyTrim(rs.Rows(0)("Newvalue"))
            strApplyPerSonNo = G_objService.SB_MyTrim(rs.Rows(0)("ApplyPerSonNo"))
            dtApplyDate = G_objService.DB_MyDate(rs.Rows(0)("ApplyDate"))
            strconfirmPerSonNO = G_objService.SB_MyTrim(rs.Rows(0)("confirmPerSonNO"))
            dtconfirmDate = G_objService.DB_MyDate(rs.Rows(0)("confirmDate"))
            strmasterCode = G_objService.SB_MyTrim(rs.Rows(0)("masterCode"))
            Return True
        Catch ex As Exception
            G_objService.Sys_WriteDebug("svcApplication.LoadDataFromDB", ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes all nine data columns whatever was edited. OHtype is written bare; both dates use
    ''' yyyy-MM-dd HH:mm:ss, so the cleared default becomes '1900-01-01 00:00:00'; the other columns
    ''' are quoted through SB_FormatSQLString. The WHERE key is the current lApplicationID.
    ''' </summary>
    Public Function GetUpdateSQL() As String
        Dim strSqlCmd As String

        strSqlCmd = "Update svcApplication Set "
        strSqlCmd += "OHtype =" & lOHtype & ","
        strSqlCmd += "Fieldtype ='" & G_objService.SB_FormatSQLString(strFieldtype) & "',"
        strSqlCmd += "Oldvalue ='" & G_objService.SB_FormatSQLString(strOldvalue) & "',"
        strSqlCmd += "Newvalue ='" & G_objService.SB_FormatSQLString(strNewvalue) & "',"
        strSqlCmd += "ApplyPerSonNo ='" & G_objService.SB_FormatSQLString(strApplyPerSonNo) & "',"
        strSqlCmd += "ApplyDate ='" & Format(dtApplyDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSqlCmd += "confirmPerSonNO ='" & G_objService.SB_FormatSQLString(strconfirmPerSonNO) & "',"
        strSqlCmd += "confirmDate ='" & Format(dtconfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSqlCmd += "masterCode ='" & G_objService.SB_FormatSQLString(strmasterCode) & "'"

        strSqlCmd = strSqlCmd & " Where ApplicationID =" & lApplicationID

        Return strSqlCmd
    End Function

    ''' <summary>
    ''' Lists the same nine columns and values in matching order and leaves out ApplicationID, which
    ''' SaveToDB takes from DB_GetInsertID. A new column must go into both lists at the same place.
    ''' </summary>
    Public Function GetInsertSQL() As String
        Dim strSqlCmd As String

        strSqlCmd = "Insert Into svcApplication ("
        strSqlCmd += "OHtype,"
        strSqlCmd += "Fieldtype,"
        strSqlCmd += "Oldvalue,"
        strSqlCmd += "Newvalue,"
        strSqlCmd += "ApplyPerSonNo,"
        strSqlCmd += "ApplyDate,"
        strSqlCmd += "confirmPerSonNO,"
        strSqlCmd += "confirmDate,"
        strSqlCmd += "masterCode"

        strSqlCmd += ") Values("
        strSqlCmd += "" & lOHtype & ","
        strSqlCmd += "'" & G_objService.SB_FormatSQLString(strFieldtype) & "',"
        strSqlCmd += "'" & G_objService.SB_FormatSQLString(strOldvalue) & "',"
        strSqlCmd += "'" & G_objService.SB_FormatSQLString(strNewvalue) & "',"
        strSqlCmd += "'" & G_objService.SB_FormatSQLString(strApplyPerSonNo) & "',"
        strSqlCmd += "'" & Format(dtApplyDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSqlCmd += "'" & G_objService.SB_FormatSQLString(strconfirmPerSonNO) & "',"
        strSqlCmd += "'" & Format(dtconfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSqlCmd += "'" & G_objService.SB_FormatSQLString(strmasterCode) & "'"
        strSqlCmd += ")"

        Return strSqlCmd
    End Function

    ''' <summary>
    ''' Blanks every field and sets the ID to -1 and the status to NEW. Both dates start at
    ''' 1900-01-01, and SaveToDB writes that value as it stands unless a caller sets another.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        '设置缺省的数值
        lObjStatus = SysObjStatusConstants.SYS_OBJ_STATUS_NEW
        lApplicationID = -1
        lOHtype = 0
        strFieldtype = ""
        strOldvalue = ""
        strNewvalue = ""
        strApplyPerSonNo = ""
        dtApplyDate = "1900-01-01"
        strconfirmPerSonNO = ""
        dtconfirmDate = "1900-01-01"
        strmasterCode = ""

    End Sub

    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub
    ''' <summary>
    ''' Same rule as in SvcBillingInfo: only INITIAL becomes UPDATE. Example: setting
    ''' confirmPerSonNO on a loaded record turns it to UPDATE, so the next SaveToDB rewrites the
    ''' row. On a NEW record the same assignment leaves it NEW, and it is inserted.
    ''' </summary>
    Private Sub ChangeObjStatus() '状态变成Update
        Select Case lObjStatus
            Case SysObjStatusConstants.SYS_OBJ_STATUS_NEW '没有改变
            Case SysObjStatusConstants.SYS_OBJ_STATUS_UPDATE '没有改变
            Case SysObjStatusConstants.SYS_OBJ_STATUS_INITIAL '变为更新
                lObjStatus = SysObjStatusConstants.SYS_OBJ_STATUS_UPDATE '变为更新
            Case SysObjStatusConstants.SYS_OBJ_STATUS_INSERT
        End Select
    End Sub
#End Region

End Class
