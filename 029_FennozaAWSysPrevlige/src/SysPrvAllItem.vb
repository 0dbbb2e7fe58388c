' Maps one row of the SysPrvAllItem table onto an object holding a description and four integer
' columns, and tracks its lifecycle state so that saving becomes an insert, an update or nothing.
' Each data setter with a changed value calls ChangeObjStatus, which turns a loaded object into an
' edited one. LoadFromDB and CopyFromDB fill the fields through LoadDataFromDB. SaveToDB and
' Delete build SQL text and send it through G_objService, which SetService assigns only when the
' service reports a connection. Errors are reported through a False return and an appended
' ErrorMessage.
Imports ADODB
Imports CalvoBex.SysConst

Public Class SysPrvAllItem
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' New inserts, Edit updates and Load skips the write. Delete and any other value make SaveToDB
    ''' fail.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants

    ''' <summary>
    ''' Never reset by this class, so after several failures it holds every message in sequence.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' The row key, -1 until an insert assigns one. Setting it directly does not mark the object
    ''' edited.
    ''' </summary>
    Private lPrvAllItemID As Integer
    Private strItemDesc As String
    Private lItemType As Integer
    Private lValidFlag As Integer
    Private lMultiFlag As Integer
    Private lOrderIdx As Integer

    Public Sub New()
        '''设置默认值
        Call SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Returns False and keeps the previous service when the given one is not connected.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    Public Property ObjStatus() As SysObjStatusConstants 'usercode
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            If lObjStatus <> Value Then
                lObjStatus = Value

            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String 'usercode
        Get
            Return strErrorMsg
        End Get
    End Property

    Public Property PrvAllItemID() As Integer 'usercode
        Get
            Return lPrvAllItemID
        End Get
        Set(ByVal Value As Integer)
            lPrvAllItemID = Value
        End Set
    End Property

    Public Property ItemDesc() As String 'usercode
        Get
            Return strItemDesc
        End Get
        Set(ByVal Value As String)
            ' Comparing the values first means assigning the same description again leaves a
            ' loaded object in the Load state, and no update is issued.
            If strItemDesc <> Value Then
                strItemDesc = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItemType() As Integer 'usercode
        Get
            Return lItemType
        End Get
        Set(ByVal Value As Integer)
            If lItemType <> Value Then
                lItemType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ValidFlag() As Integer 'usercode
        Get
            Return lValidFlag
        End Get
        Set(ByVal Value As Integer)
            If lValidFlag <> Value Then
                lValidFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MultiFlag() As Integer 'usercode
        Get
            Return lMultiFlag
        End Get
        Set(ByVal Value As Integer)
            If lMultiFlag <> Value Then
                lMultiFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderIdx() As Integer 'usercode
        Get
            Return lOrderIdx
        End Get
        Set(ByVal Value As Integer)
            If lOrderIdx <> Value Then
                lOrderIdx = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Falls back to the current key when no argument is given. If both are negative it returns
    ''' False without touching the fields or the message. Every other failure calls ClearData, so
    ''' partially read values and earlier edits are discarded.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean 'usercode
        '''从数据库中装载数据
        On Error GoTo ErrorHandler
        If lKey < 0 Then
            lKey = lPrvAllItemID
        End If
        If lKey < 0 Then
            Exit Function
        Else
            LoadFromDB = False
            If G_objService.DB_IsConnect() Then
                If LoadDataFromDB(lKey) Then
                    lPrvAllItemID = lKey
                    LoadFromDB = True
                Else
                    GoTo ErrorHandler
                End If
            Else
                strErrorMsg = "没有数据库联结!"
                GoTo ErrorHandler
            End If
            ' Placed after the read because the read writes the fields directly, so the state only
            ' becomes Load once the data is complete.
            lObjStatus = SysObjStatusConstants.SysLoadObjStatus
        End If
        Exit Function
ErrorHandler:
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    ''' <summary>
    ''' Turns a stored row into an unsaved duplicate. For example, with item 12 loaded,
    ''' CopyFromDB(12) keeps the fields, sets the key to -1 and the state to New, and the next
    ''' SaveToDB inserts a second row. A different key is loaded from the database first.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean 'usercode
        '''从数据库中复本数据
        If lKey < 0 Then
            lKey = lPrvAllItemID
        End If
        If lKey < 0 Then
            CopyFromDB = False
        Else
            If (lKey = lPrvAllItemID) And (lObjStatus = SysObjStatusConstants.SysLoadObjStatus) Then
                lPrvAllItemID = -1
                lObjStatus = SysObjStatusConstants.SysNewObjStatus
                CopyFromDB = True

            ElseIf LoadFromDB(lKey) Then
                lPrvAllItemID = -1
                lObjStatus = SysObjStatusConstants.SysNewObjStatus

                CopyFromDB = True
            Else
                CopyFromDB = False
            End If
        End If
    End Function

    Public Function SaveToDB() As Boolean 'usercode
        '''存入数据
        On Error GoTo ErrorHandler
        Dim strSQL As String
        If G_objService.DB_IsConnect() Then
            Select Case lObjStatus
                Case SysObjStatusConstants.SysNewObjStatus
                    '''新增
                    strSQL = GetInsertSQL()
                    ' The key comes from DB_GetInsertID. A value of zero or less is reported as an
                    ' insert failure, and the state stays New, so a retry inserts again.
                    lPrvAllItemID = G_objService.DB_GetInsertID(strSQL)
                    If lPrvAllItemID > 0 Then
                        lObjStatus = SysObjStatusConstants.SysLoadObjStatus
                        SaveToDB = True

                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandler
                    End If
                Case SysObjStatusConstants.SysEditObjStatus
                    strSQL = GetUpdateSQL()
                    ' An update that DB_ExecUpdateSQL reports as failed leaves the state at Edit,
                    ' so a later SaveToDB retries the update.
                    If G_objService.DB_ExecUpdateSQL(strSQL) Then
                        lObjStatus = SysObjStatusConstants.SysLoadObjStatus
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandler
                    End If
                Case SysObjStatusConstants.SysLoadObjStatus
                    SaveToDB = True
                Case Else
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
        SaveToDB = False
    End Function

    ''' <summary>
    ''' A negative key sets a message without the ErrorToString suffix. After a successful delete,
    ''' ClearData resets this object whichever row was removed, so the object becomes a blank New
    ''' item.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean 'usercode
        '''删除数据
        On Error GoTo ErrorHandler
        Dim strSQL As String
        If lKey < 0 Then
            lKey = lPrvAllItemID
        End If
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False
        If G_objService.DB_IsConnect() Then
            strSQL = "Delete From SysPrvAllItem Where PrvAllItemID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL) Then
                lObjStatus = SysObjStatusConstants.SysNewObjStatus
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
        Call ClearData()
        Exit Function
ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Reads the five data columns. SB_MyTrim and SB_MyVal convert the raw field values before they
    ''' are assigned, and CInt then rounds to an integer. A CInt overflow or a missing column jumps
    ''' to NoData.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo NoData
        Dim rstTmp As Recordset
        rstTmp = G_objService.DB_ExecSelectSQL("Select * From SysPrvAllItem Where PrvAllItemID = " & lKey)
        If rstTmp.EOF Then
            LoadDataFromDB = False
            rstTmp.Close()
            Exit Function
        Else
            LoadDataFromDB = True
            strItemDesc = G_objService.SB_MyTrim(rstTmp.Fields("ItemDesc").Value)
            lItemType = CInt(G_objService.SB_MyVal(rstTmp.Fields("ItemType").Value))
            lValidFlag = CInt(G_objService.SB_MyVal(rstTmp.Fields("ValidFlag").Value))
            lMultiFlag = CInt(G_objService.SB_MyVal(rstTmp.Fields("MultiFlag").Value))
            lOrderIdx = CInt(G_objService.SB_MyVal(rstTmp.Fields("OrderIdx").Value))

        End If
        rstTmp.Close()

        Exit Function
NoData:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The recordset is closed only if it was assigned and is still open when the error occurs.
        If Not rstTmp Is Nothing AndAlso rstTmp.State = ObjectStateEnum.adStateOpen Then rstTmp.Close()
        LoadDataFromDB = False
    End Function

    Private Function GetUpdateSQL() As String
        '''生成更新的SQL语句
        Dim strSQL As String
        strSQL = "Update SysPrvAllItem Set "
        ' ItemDesc is passed through SB_FormatSQLString and wrapped in quotes. The four integers
        ' are appended as plain numbers, so an item with type 2 produces "ItemType=2".
        strSQL = strSQL & "ItemDesc='" & G_objService.SB_FormatSQLString(strItemDesc) & "',"
        strSQL = strSQL & "ItemType=" & lItemType & ","
        strSQL = strSQL & "ValidFlag=" & lValidFlag & ","
        strSQL = strSQL & "MultiFlag=" & lMultiFlag & ","
        strSQL = strSQL & "OrderIdx=" & lOrderIdx & ""
        ' The row is chosen by the current key, which LoadFromDB or a successful insert sets.
        strSQL = strSQL & " Where PrvAllItemID=" & lPrvAllItemID
        GetUpdateSQL = strSQL
    End Function

    Private Function GetInsertSQL() As String
        '''生成插入的SQL语句
        Dim strSQL As String
        ' The key column is left out of the insert, and DB_GetInsertID supplies the key value
        ' after the insert.
        strSQL = "Insert Into SysPrvAllItem ("
        strSQL = strSQL & "ItemDesc,"
        strSQL = strSQL & "ItemType,"
        strSQL = strSQL & "ValidFlag,"
        strSQL = strSQL & "MultiFlag,"
        strSQL = strSQL & "OrderIdx"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strItemDesc) & "',"
        strSQL = strSQL & "" & lItemType & ","
        strSQL = strSQL & "" & lValidFlag & ","
        strSQL = strSQL & "" & lMultiFlag & ","
        strSQL = strSQL & "" & lOrderIdx & ""
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Unlike the integer fields of the detail class, these default to 0. Only the key uses -1,
    ''' which is what marks the object as not yet stored.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False) 'usercode
        '''将数据清空,回到初始状态
        lObjStatus = SysObjStatusConstants.SysNewObjStatus
        lPrvAllItemID = -1
        strItemDesc = ""
        lItemType = 0
        lValidFlag = 0
        lMultiFlag = 0
        lOrderIdx = 0

    End Sub

    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    ''' <summary>
    ''' Called after a field value changes. A loaded object becomes Edit, while New, Edit and Delete
    ''' states are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.SysNewObjStatus
                ''' 新增对象，不作任何状态变化
            Case SysObjStatusConstants.SysEditObjStatus
                ''' 修改对象，不作任何状态变化
            Case SysObjStatusConstants.SysLoadObjStatus
                lObjStatus = SysObjStatusConstants.SysEditObjStatus
            Case SysObjStatusConstants.SysDeleteObjStatus
                ''' 状态为已删除，不作任何状态变化
        End Select
    End Sub
End Class
