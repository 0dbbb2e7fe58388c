Imports System
Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysConst
''' <summary>
''' Represents one row of the SvcExpressDtl table, keyed by ExpressDtlID, holding custom form fields
''' and the IDs of the order custom form and the delivery note it belongs to. The status field
''' drives persistence. ClearData sets OBJ_Add, a successful LoadFromDB or SaveToDB sets OBJ_Loaded,
''' and data setters move OBJ_Loaded to OBJ_Modify through ChangeObjStatus. SaveToDB then chooses
''' insert, update or no work from that status. All SQL runs through G_objService, which SetService
''' must assign before any load, save or delete. Failures return False and leave text in
''' ErrorMessage.
''' </summary>
Public Class SvcExpressDtl
    Inherits SysBaseCargo
    ''' <summary>
    ''' SaveToDB reads this: OBJ_Add inserts, OBJ_Modify updates, OBJ_Loaded sends nothing, and any
    ''' other value makes the save fail.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants         '状态
    ''' <summary>
    ''' The L1 and L0 paths append ErrorToString() here, and only some paths assign a message first,
    ''' so text from earlier calls can remain.
    ''' </summary>
    Private strErrorMsg As String                       '错误讯息
    ''' <summary>
    ''' The value -1 means no stored row. LoadFromDB and a successful insert set it; ClearData and
    ''' CopyFromDB reset it to -1.
    ''' </summary>
    Private lExpressDtlID As Int32            '关联索引标识
    Private strCustomDocNo As String          '表单编号
    Private strCustomDocCode As String        '表单代号
    Private strDocName As String              '表单名称
    Private lDocType As Int32                 '单据类型
    Private strDocNote As String              '表单描述
    Private strMakingPersonNo As String       '制作作者
    Private dtMakingDate As Date              '制作日期
    ''' <summary>
    ''' Set to -1 by ClearData.
    ''' </summary>
    Private lOrderCustomDocID As Int32        '关联的订单自定义表单ID
    Private lExpressID As Int32               '送货单ID

    Public Sub New()
        MyBase.New()
        SetDefaultNew()
    End Sub
    ''' <summary>
    ''' Assigns the service only when it reports a live connection; otherwise the previous service
    ''' stays in place and False returns.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' The setter skips ChangeObjStatus, so a caller can force a status, for example OBJ_Modify to
    ''' make SaveToDB update.
    ''' </summary>
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return Me.lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            If Me.lObjStatus <> Value Then
                Me.lObjStatus = Value
            End If
        End Set
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property
    ''' <summary>
    ''' Setting the key leaves the status alone, so a new object given a key stays OBJ_Add and
    ''' SaveToDB would still insert.
    ''' </summary>
    Public Property ExpressDtlID() As Int32
        Get
            Return Me.lExpressDtlID
        End Get
        Set(ByVal Value As Int32)
            Me.lExpressDtlID = Value

        End Set
    End Property
    ''' <summary>
    ''' This setter and the data setters below act only on a real change and then call
    ''' ChangeObjStatus. Assigning the same value to a loaded object keeps it OBJ_Loaded.
    ''' </summary>
    Public Property CustomDocNo() As String
        Get
            Return Me.strCustomDocNo
        End Get
        Set(ByVal Value As String)
            If Me.strCustomDocNo <> Value Then
                Me.strCustomDocNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CustomDocCode() As String
        Get
            Return Me.strCustomDocCode
        End Get
        Set(ByVal Value As String)
            If Me.strCustomDocCode <> Value Then
                Me.strCustomDocCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DocName() As String
        Get
            Return Me.strDocName
        End Get
        Set(ByVal Value As String)
            If Me.strDocName <> Value Then
                Me.strDocName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DocType() As Int32
        Get
            Return Me.lDocType
        End Get
        Set(ByVal Value As Int32)
            If Me.lDocType <> Value Then
                Me.lDocType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DocNote() As String
        Get
            Return Me.strDocNote
        End Get
        Set(ByVal Value As String)
            If Me.strDocNote <> Value Then
                Me.strDocNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakingPersonNo() As String
        Get
            Return Me.strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If Me.strMakingPersonNo <> Value Then
                Me.strMakingPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakingDate() As Date
        Get
            Return Me.dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If Me.dtMakingDate <> Value Then
                Me.dtMakingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OrderCustomDocID() As Int32
        Get
            Return Me.lOrderCustomDocID
        End Get
        Set(ByVal Value As Int32)
            If Me.lOrderCustomDocID <> Value Then
                Me.lOrderCustomDocID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ExpressID() As Int32
        Get
            Return Me.lExpressID
        End Get
        Set(ByVal Value As Int32)
            If Me.lExpressID <> Value Then
                Me.lExpressID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' With no argument it uses the current key. If that is also -1, it returns False without
    ''' changing the data or the message.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        On Error GoTo L1
        If lKey < 0 Then
            lKey = Me.lExpressDtlID
        End If
        If lKey < 0 Then
            Return False
        End If
        Dim bRetVal As Boolean = False
        If G_objService.DB_IsConnect Then
            ' For example, LoadFromDB(42) with a matching row sets the key to 42, marks the object
            ' OBJ_Loaded and returns True. With no matching row, control jumps to L1.
            If LoadDataFromDB(lKey) Then
                Me.lExpressDtlID = lKey
                bRetVal = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        Me.lObjStatus = SysObjStatusConstants.OBJ_Loaded
        Return bRetVal
' Every failure ends here. ClearData resets all fields, leaving OBJ_Add and key -1, so a failed
' load never leaves partial data.
L1:
        ClearData()
        strErrorMsg &= ErrorToString()
        Return (False)
    End Function
    ''' <summary>
    ''' Turns a stored row into an unsaved copy that SaveToDB will insert as a new row.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        If lKey < 0 Then
            lKey = Me.lExpressDtlID
        End If
        If lKey < 0 Then
            Return (False)
        ElseIf lKey = Me.lExpressDtlID And Me.lObjStatus = SysObjStatusConstants.OBJ_Loaded Then
            Me.lExpressDtlID = -1
            Me.lObjStatus = SysObjStatusConstants.OBJ_Add
            Return (True)
        Else
            ' Otherwise it loads the row, then drops the key to -1 so the copy has no identity.
            If LoadFromDB(lKey) Then
                Me.lExpressDtlID = -1
                Me.lObjStatus = SysObjStatusConstants.OBJ_Add
                Return (True)
            Else
                Return (False)
            End If
        End If
    End Function
    ''' <summary>
    ''' For example, a new object with its fields set is OBJ_Add. It inserts, gets a key such as 57
    ''' from DB_GetInsertID, and becomes OBJ_Loaded. A later setter change makes the next call
    ''' update row 57.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        Dim strSQL As String
        Dim bRetVal As Boolean
        If G_objService.DB_IsConnect Then
            Select Case Me.lObjStatus
                Case SysObjStatusConstants.OBJ_Add
                    strSQL = GetInsertSQL()
                    Me.lExpressDtlID = G_objService.DB_GetInsertID(strSQL, False)
                    ' A returned key of zero or less counts as a failed insert.
                    If Me.lExpressDtlID > 0 Then
                        Me.lObjStatus = SysObjStatusConstants.OBJ_Loaded
                        bRetVal = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.OBJ_Modify
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        Me.lObjStatus = SysObjStatusConstants.OBJ_Loaded
                        bRetVal = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If

                ' Nothing has changed since the load or save, so no SQL is sent and the call
                ' succeeds.
                Case SysObjStatusConstants.OBJ_Loaded
                    bRetVal = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        Return bRetVal
L1:
        strErrorMsg &= ErrorToString()
        Return (False)
    End Function
    ''' <summary>
    ''' Deletes by the given key or the current one. On success ClearData empties this object, even
    ''' when lKey named a different row, so a later SaveToDB would insert.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Int32 = -1) As Boolean
        On Error GoTo L1
        Dim strSQL As String
        If lKey < 0 Then
            lKey = Me.lExpressDtlID
        End If
        ' This path returns before L1, so no ErrorToString text is appended to the message.
        If lKey < 0 Then
            ' There is no data loaded to delete
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Dim bRetVal As Boolean
        bRetVal = False
        If G_objService.DB_IsConnect Then
            strSQL = "Delete From SvcExpressDtl Where ExpressDtlID= " & lKey
            ' Success depends only on the result of DB_ExecUpdateSQL.
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                Me.lObjStatus = SysObjStatusConstants.OBJ_Add
                bRetVal = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            bRetVal = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ClearData()
        Return bRetVal
L1:
        strErrorMsg &= ErrorToString()
        Return (False)
    End Function
    ''' <summary>
    ''' Fills the fields from the first row the select returns and leaves the key and status to
    ''' LoadFromDB. With no row it returns False and leaves the message unchanged.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Int32) As Boolean
        On Error GoTo L0
        Dim rsData As Recordset
        Dim bRetVal As Boolean

        rsData = G_objService.DB_ExecSelectSQL("Select * From SvcExpressDtl Where ExpressDtlID = " & lKey, False)
        If rsData.EOF Then
            rsData.Close()
            Return (False)
        End If
        bRetVal = True
        ' Each column passes through the service's trim, number or date helper before it is stored
        ' in a field.
        strCustomDocNo = G_objService.SB_MyTrim(rsData.Fields("CustomDocNo").Value)
        strCustomDocCode = G_objService.SB_MyTrim(rsData.Fields("CustomDocCode").Value)
        strDocName = G_objService.SB_MyTrim(rsData.Fields("DocName").Value)
        lDocType = G_objService.SB_MyVal(rsData.Fields("DocType").Value)
        strDocNote = G_objService.SB_MyTrim(rsData.Fields("DocNote").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsData.Fields("MakingPersonNo").Value)
        dtMakingDate = G_objService.DB_MyDate(rsData.Fields("MakingDate").Value)
        lOrderCustomDocID = G_objService.SB_MyVal(rsData.Fields("OrderCustomDocID").Value)
        lExpressID = G_objService.SB_MyVal(rsData.Fields("ExpressID").Value)
        rsData.Close()
        Return bRetVal
L0:
        strErrorMsg &= ErrorToString()
        If Not rsData Is Nothing AndAlso rsData.State <> ObjectStateEnum.adStateClosed Then rsData.Close()
        Return (False)
    End Function
    ''' <summary>
    ''' Rewrites all nine data columns of the current ExpressDtlID. Strings go through
    ''' SB_FormatSQLString inside quotes, and numbers are unquoted.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update SvcExpressDtl Set "
        strSQL &= "CustomDocNo='" & G_objService.SB_FormatSQLString(strCustomDocNo) & "',"
        strSQL &= "CustomDocCode='" & G_objService.SB_FormatSQLString(strCustomDocCode) & "',"
        strSQL &= "DocName='" & G_objService.SB_FormatSQLString(strDocName) & "',"
        strSQL &= "DocType=" & lDocType & ","
        strSQL &= "DocNote='" & G_objService.SB_FormatSQLString(strDocNote) & "',"
        strSQL &= "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' Writes the date as quoted text. The ClearData default gives '1900-01-01 00:00:00'.
        strSQL &= "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "OrderCustomDocID=" & lOrderCustomDocID & ","
        strSQL &= "ExpressID=" & lExpressID & ""
        strSQL &= " Where ExpressDtlID=" & lExpressDtlID
        Return (strSQL)
    End Function
    ''' <summary>
    ''' Builds the column list and the value list in the same order. ExpressDtlID is left out
    ''' because SaveToDB reads the new key back through DB_GetInsertID.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into SvcExpressDtl ("
        strSQL &= "CustomDocNo,"
        strSQL &= "CustomDocCode,"
        strSQL &= "DocName,"
        strSQL &= "DocType,"
        strSQL &= "DocNote,"
        strSQL &= "MakingPersonNo,"
        strSQL &= "MakingDate,"
        strSQL &= "OrderCustomDocID,"
        strSQL &= "ExpressID"
        strSQL &= ") Values("
        strSQL &= "'" & G_objService.SB_FormatSQLString(strCustomDocNo) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strCustomDocCode) & "',"
        ' DocName and DocType share this line, which keeps the values in the same order as the
        ' columns.
        strSQL &= "'" & G_objService.SB_FormatSQLString(strDocName) & "'," & lDocType & ","
        strSQL &= "'" & G_objService.SB_FormatSQLString(strDocNote) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL &= "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "" & lOrderCustomDocID & ","
        strSQL &= "" & lExpressID & ""
        strSQL &= ")"
        Return (strSQL)
    End Function

    ''' <summary>
    ''' Resets the object to an empty new row: OBJ_Add, both link IDs and the key at -1, DocType 0
    ''' and date 1900-01-01. The constructor, failed loads and successful deletes use it.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        Me.lObjStatus = SysObjStatusConstants.OBJ_Add
        Me.lExpressDtlID = -1
        Me.strCustomDocNo = ""
        Me.strCustomDocCode = ""
        strDocName = ""
        lDocType = 0
        strDocNote = ""
        strMakingPersonNo = ""
        dtMakingDate = CDate("1900-01-01")
        lOrderCustomDocID = -1
        lExpressID = -1
    End Sub

    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    ''' <summary>
    ''' Only OBJ_Loaded becomes OBJ_Modify. A new object stays OBJ_Add so it still inserts, and
    ''' OBJ_Modify and OBJ_Delete stay as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case Me.lObjStatus
            Case SysObjStatusConstants.OBJ_Add
            Case SysObjStatusConstants.OBJ_Modify
            Case SysObjStatusConstants.OBJ_Loaded
                Me.lObjStatus = SysObjStatusConstants.OBJ_Modify
            Case SysObjStatusConstants.OBJ_Delete
        End Select
    End Sub

End Class
