' Maps one SysDeskTopUser row onto an object that tracks its own edit state; the row links a
' desktop item to a privilege and holds a row index, an order index, a size and an SQL text. The
' status field drives persistence. The constructor and ClearData start at OBJ_NEW, a successful
' load or save moves it to OBJ_READ, and changing a data property while OBJ_READ moves it to
' OBJ_EDIT. SaveToDB reads that status to run the INSERT from GetInsertSQL or the UPDATE from
' GetUpdateSQL. Every database call goes through G_objService, so it must hold a connected server,
' for example through SetService, before loading, saving or deleting.
Imports CalvoBex.SysConst
Imports ADODB

Public Class SysDeskTopUser
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Current persistence state. The data setters only promote OBJ_READ to OBJ_EDIT, and SaveToDB
    ''' reads this value to choose between insert, update or nothing.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Failure text. The error paths append to it with &amp;=, and no method here resets it, so
    ''' text from earlier failures stays in front of newer text.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Row key, where -1 means the object is not yet in the table. After an insert it is filled
    ''' from DB_GetInsertID.
    ''' </summary>
    Private lDeskTopUserID As Integer
    Private lDeskTopItemID As Integer
    Private lPreviligeID As Integer
    Private lRowIndex As Integer
    Private lOrderIndex As Integer
    Private cItemWidth As Decimal
    Private cItemHeight As Decimal
    Private strItemPrvSQL As String

    Public Sub New()
        SetDefaultNew()
    End Sub
    ''' <summary>
    ''' Stores the server only when it reports a live connection. On False the previous G_objService
    ''' stays in place.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Assigning this directly skips ChangeObjStatus, so a caller can force a state such as
    ''' OBJ_EDIT to make SaveToDB issue an UPDATE.
    ''' </summary>
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            If lObjStatus = Value Then Exit Property
            lObjStatus = Value
        End Set
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property
    ''' <summary>
    ''' Unlike the other data setters this one never calls ChangeObjStatus, so changing only the key
    ''' does not mark the object for update. GetUpdateSQL still puts whatever key is set here into
    ''' its Where clause.
    ''' </summary>
    Public Property DeskTopUserID() As Integer
        Get
            Return lDeskTopUserID
        End Get
        Set(ByVal Value As Integer)
            lDeskTopUserID = Value
        End Set
    End Property
    Public Property DeskTopItemID() As Integer
        Get
            Return lDeskTopItemID
        End Get
        Set(ByVal Value As Integer)
            ' Assigning an equal value returns early, so an OBJ_READ object is not marked OBJ_EDIT
            ' and SaveToDB will not write it.
            If lDeskTopItemID = Value Then Exit Property
            lDeskTopItemID = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property PreviligeID() As Integer
        Get
            Return lPreviligeID
        End Get
        Set(ByVal Value As Integer)
            If lPreviligeID = Value Then Exit Property
            lPreviligeID = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property RowIndex() As Integer
        Get
            Return lRowIndex
        End Get
        Set(ByVal Value As Integer)
            If lRowIndex = Value Then Exit Property
            lRowIndex = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property OrderIndex() As Integer
        Get
            Return lOrderIndex
        End Get
        Set(ByVal Value As Integer)
            If lOrderIndex = Value Then Exit Property
            lOrderIndex = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property ItemWidth() As Decimal
        Get
            Return cItemWidth
        End Get
        Set(ByVal Value As Decimal)
            If cItemWidth = Value Then Exit Property
            cItemWidth = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property ItemHeight() As Decimal
        Get
            Return cItemHeight
        End Get
        Set(ByVal Value As Decimal)
            If cItemHeight = Value Then Exit Property
            cItemHeight = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property ItemPrvSQL() As String
        Get
            Return strItemPrvSQL
        End Get
        Set(ByVal Value As String)
            If strItemPrvSQL = Value Then Exit Property
            strItemPrvSQL = Value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Reads the row for lKey, or for the current DeskTopUserID when lKey is omitted or negative.
    ''' If both are negative it returns False without touching fields, status or message. On success
    ''' the fields hold the row and the status is OBJ_READ. Any failure, including a missing row,
    ''' runs ClearData, so the object returns to its new defaults.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        If lKey < 0 Then lKey = lDeskTopUserID
        If lKey < 0 Then Exit Function
        LoadFromDB = False
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) = False Then GoTo L1
            lDeskTopUserID = lKey
            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        lObjStatus = SysObjStatusConstants.OBJ_READ
        Exit Function
L1:
        ' Wipes any fields that LoadDataFromDB filled partway before the error text is added.
        ClearData(False)
        strErrorMsg &= ErrorToString()
        LoadFromDB = False
    End Function

    ''' <summary>
    ''' Turns a stored row into an unsaved copy: the key becomes -1 and the status OBJ_NEW, so the
    ''' next SaveToDB inserts a new row with the same values. With row 7 already loaded and
    ''' OBJ_READ, CopyFromDB(7) skips the reload and only resets the key, while CopyFromDB(9) loads
    ''' row 9 first.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lDeskTopUserID
        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lDeskTopUserID And lObjStatus = SysObjStatusConstants.OBJ_READ Then
            lDeskTopUserID = -1
            lObjStatus = SysObjStatusConstants.OBJ_NEW
            CopyFromDB = True
        ElseIf LoadFromDB(lKey) Then
            lDeskTopUserID = -1
            lObjStatus = SysObjStatusConstants.OBJ_NEW
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function

    ''' <summary>
    ''' OBJ_NEW inserts and keeps the returned ID, OBJ_EDIT updates by DeskTopUserID, and OBJ_READ
    ''' returns True without a query. Any other state, such as OBJ_DELETE, fails. A failed insert or
    ''' update leaves the status unchanged, so the same save can be tried again.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L2
        Dim strSQL As String
        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysObjStatusConstants.OBJ_NEW
                    strSQL = GetInsertSQL()
                    lDeskTopUserID = G_objService.DB_GetInsertID(strSQL, False)
                    ' An ID of zero or less counts as a failed insert, but lDeskTopUserID already
                    ' holds that returned value.
                    If lDeskTopUserID > 0 Then
                        lObjStatus = SysObjStatusConstants.OBJ_READ
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L2
                    End If
                Case SysObjStatusConstants.OBJ_EDIT
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.OBJ_READ
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L2
                    End If
                Case SysObjStatusConstants.OBJ_READ
                    SaveToDB = True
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
        strErrorMsg &= ErrorToString()
        SaveToDB = False
    End Function

    ''' <summary>
    ''' Deletes the row for lKey, or for the current key when lKey is omitted or negative. After a
    ''' successful delete, ClearData resets this object even when lKey named a different row from
    ''' the one it holds.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        If lKey < 0 Then lKey = lDeskTopUserID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False
        If G_objService.DB_IsConnect Then
            Dim strSQL As String
            strSQL = "Delete From SysDeskTopUser Where DeskTopUserID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysObjStatusConstants.OBJ_NEW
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
        ClearData(False)
        Exit Function
L1:
        strErrorMsg &= ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Fills every field from the first matching row, with each column passed through SB_MyVal or
    ''' SB_MyTrim. When no row matches it returns False and leaves the fields untouched.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim rsData As Recordset
        On Error GoTo L0
        rsData = G_objService.DB_ExecSelectSQL("Select * From SysDeskTopUser Where DeskTopUserID = " & lKey, False)
        If rsData.EOF Then
            LoadDataFromDB = False
            rsData.Close()
            Exit Function
        End If
        LoadDataFromDB = True
        lDeskTopUserID = G_objService.SB_MyVal(rsData.Fields("DeskTopUserID").Value)
        lDeskTopItemID = G_objService.SB_MyVal(rsData.Fields("DeskTopItemID").Value)
        lPreviligeID = G_objService.SB_MyVal(rsData.Fields("PreviligeID").Value)
        lRowIndex = G_objService.SB_MyVal(rsData.Fields("RowIndex").Value)
        lOrderIndex = G_objService.SB_MyVal(rsData.Fields("OrderIndex").Value)
        cItemWidth = G_objService.SB_MyVal(rsData.Fields("ItemWidth").Value)
        cItemHeight = G_objService.SB_MyVal(rsData.Fields("ItemHeight").Value)
        strItemPrvSQL = G_objService.SB_MyTrim(rsData.Fields("ItemPrvSQL").Value)
        rsData.Close()
        Exit Function
L0:
        ' The recordset is checked for Nothing and open state before closing, because the select
        ' itself may have raised the error.
        If Not rsData Is Nothing AndAlso rsData.State = ObjectStateEnum.adStateOpen Then rsData.Close()
        strErrorMsg &= ErrorToString()
        LoadDataFromDB = False
    End Function
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update SysDeskTopUser Set "
        strSQL &= "DeskTopItemID=" & lDeskTopItemID & ","
        strSQL &= "PreviligeID=" & lPreviligeID & ","
        strSQL &= "RowIndex=" & lRowIndex & ","
        strSQL &= "OrderIndex=" & lOrderIndex & ","
        ' InvariantCulture always writes a period as the decimal separator, so 12.5 becomes 12.5
        ' and not 12,5, which the SQL would read as two tokens.
        strSQL &= "ItemWidth=" & cItemWidth.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        strSQL &= "ItemHeight=" & cItemHeight.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        strSQL &= "ItemPrvSQL='" & G_objService.SB_FormatSQLString(strItemPrvSQL) & "'"
        ' The update targets the current key, so for an OBJ_EDIT object it must still be the ID of
        ' the loaded row.
        strSQL &= " Where DeskTopUserID=" & lDeskTopUserID
        GetUpdateSQL = strSQL
    End Function

    Private Function GetInsertSQL() As String
        Dim strSQL As String
        ' The key column is left out because the database supplies it, and SaveToDB reads it back
        ' through DB_GetInsertID. The column list and value list must stay in the same order.
        strSQL = "Insert Into SysDeskTopUser ("
        strSQL &= "DeskTopItemID,"
        strSQL &= "PreviligeID,"
        strSQL &= "RowIndex,"
        strSQL &= "OrderIndex,"
        strSQL &= "ItemWidth,"
        strSQL &= "ItemHeight,"
        strSQL &= "ItemPrvSQL"
        strSQL &= ") Values("
        strSQL &= lDeskTopItemID & ","
        strSQL &= lPreviligeID & ","
        strSQL &= lRowIndex & ","
        strSQL &= lOrderIndex & ","
        strSQL &= cItemWidth.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        strSQL &= cItemHeight.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        strSQL &= "'" & G_objService.SB_FormatSQLString(strItemPrvSQL) & "'"
        strSQL &= ")"
        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Sets the status to OBJ_NEW, the three ID fields to -1, the indexes and sizes to 0 and the
    ''' SQL text to empty. The error message is left as it is.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.OBJ_NEW
        lDeskTopUserID = -1
        lDeskTopItemID = -1
        lPreviligeID = -1
        lRowIndex = 0
        lOrderIndex = 0
        cItemWidth = 0
        cItemHeight = 0
        strItemPrvSQL = ""
    End Sub
    Private Sub SetDefaultNew()
        ClearData(False)
    End Sub
    ''' <summary>
    ''' Only OBJ_READ changes, becoming OBJ_EDIT. A new object stays OBJ_NEW so it is still
    ''' inserted, and other states are kept.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.OBJ_NEW
            Case SysObjStatusConstants.OBJ_EDIT
            Case SysObjStatusConstants.OBJ_READ
                lObjStatus = SysObjStatusConstants.OBJ_EDIT
            Case SysObjStatusConstants.OBJ_DELETE
        End Select
    End Sub
End Class
