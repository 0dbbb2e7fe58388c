' Maps one row of the SysDeskTopItem table to an object that loads, copies, saves and deletes
' itself. It works through a service set with SetService, which must be connected before any
' database method is called. A status field drives saving: ClearData and CopyFromDB leave the
' object in Copy state, so SaveToDB inserts a new row. A successful load sets Normal, and any
' setter that really changes a value turns Normal into Changed, so the next save updates. The
' load, save and delete methods report failure by returning False and leaving text in
' ErrorMessage, and MakeAddToUser turns a stored item's defaults into a per-privilege placement.
Imports ADODB

    '**********************************************************
    'Purpose:  SysDeskTopItem class for db table SysDeskTopItem
    '
    'Create Date:2003-09-07 15:32:26
    '**********************************************************
Public Class SysDeskTopItem
    Inherits CalvoBex.SysBaseCargo

        '默认属性
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Error paths either set a fixed message or append runtime error text to it. A successful call
    ''' leaves it as it was, so it can still show text from an earlier failure.
    ''' </summary>
    Private strErrorMsg As String

        '内部属性
    Private lDeskTopItemID As Int32
    Private strItemName As String
    Private strItemDesc As String
    Private lValidFlag As Int32
    Private strItemURL As String
    Private lItemCapIndex As Int32
    Private lOrderIndex As Int32
    Private lPreLevel As Int32
    Private cDefWidth As Decimal
    Private cDefHeight As Decimal
    Private strDefPrvSQL As String

        '构造
    Sub New()
        ' Starts every new instance empty, in Copy state with ID -1, so saving a fresh object
        ' inserts a row.
        SetDefaultNew()
    End Sub

        '设置服务
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        ' The service is stored only when it reports a live connection; otherwise the previously
        ' stored service is kept and False is returned.
        If (objSvc.DB_IsConnect) Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

        ' 状态
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Assigning a status here bypasses ChangeObjStatus, so a caller can force any state,
            ' for example Changed to make SaveToDB issue an update.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    Public Property DeskTopItemID() As Int32
        Get
            DeskTopItemID = lDeskTopItemID
        End Get
        Set(ByVal Value As Int32)
            ' Unlike the other setters this one never calls ChangeObjStatus, so changing only the
            ' key does not mark the object for saving, though updates and deletes use this key in
            ' their WHERE clause.
            lDeskTopItemID = Value
        End Set
    End Property

    Public Property ItemName() As String
        Get
            ItemName = strItemName
        End Get
        Set(ByVal Value As String)
            ' This setter and those below mark the object only when the value really differs, so
            ' reassigning the same value keeps a Normal object Normal and SaveToDB then writes
            ' nothing.
            If strItemName <> Value Then
                strItemName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItemDesc() As String
        Get
            ItemDesc = strItemDesc
        End Get
        Set(ByVal Value As String)
            If strItemDesc <> Value Then
                strItemDesc = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ValidFlag() As Int32
        Get
            ValidFlag = lValidFlag
        End Get
        Set(ByVal Value As Int32)
            If lValidFlag <> Value Then
                lValidFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItemURL() As String
        Get
            ItemURL = strItemURL
        End Get
        Set(ByVal Value As String)
            If strItemURL <> Value Then
                strItemURL = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItemCapIndex() As Int32
        Get
            ItemCapIndex = lItemCapIndex
        End Get
        Set(ByVal Value As Int32)
            If lItemCapIndex <> Value Then
                lItemCapIndex = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderIndex() As Int32
        Get
            OrderIndex = lOrderIndex
        End Get
        Set(ByVal Value As Int32)
            If lOrderIndex <> Value Then
                lOrderIndex = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PreLevel() As Int32
        Get
            PreLevel = lPreLevel
        End Get
        Set(ByVal Value As Int32)
            If lPreLevel <> Value Then
                lPreLevel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DefWidth() As Decimal
        Get
            DefWidth = cDefWidth
        End Get
        Set(ByVal Value As Decimal)
            If cDefWidth <> Value Then
                cDefWidth = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DefHeight() As Decimal
        Get
            DefHeight = cDefHeight
        End Get
        Set(ByVal Value As Decimal)
            If cDefHeight <> Value Then
                cDefHeight = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DefPrvSQL() As String
        Get
            DefPrvSQL = strDefPrvSQL
        End Get
        Set(ByVal Value As String)
            If strDefPrvSQL <> Value Then
                strDefPrvSQL = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

        '从数据库中载入数据
    Public Function LoadFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        ' Any runtime error jumps to L1, which empties the object and appends the error text.
        On Error GoTo L1

        Dim bFound As Boolean

        ' A negative key means use the current ID. If that is also negative, as after ClearData,
        ' the call returns False without touching the fields or the error message.
        If lKey < 0 Then
            lKey = lDeskTopItemID
        End If
        If lKey < 0 Then Return False

        LoadFromDB = False

        If G_objService.DB_IsConnect() Then
            bFound = LoadDataFromDB(lKey)

            ' A missing row is treated like an error: L1 clears every field and sets Copy, so a
            ' failed load never leaves values from a previous row behind.
            If Not bFound Then GoTo L1

            ' Sets the ID to the requested key after the row has filled the fields, so the ID
            ' always equals the key that was asked for.
            lDeskTopItemID = lKey

            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Normal is set only on this success path, making a later SaveToDB a no-op until a setter
        ' changes something.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Normal

        Return LoadFromDB
L1:
        ClearData()

        strErrorMsg = strErrorMsg & ErrorToString
        Return False

    End Function

        '从数据库中拷贝数据
    Public Function CopyFromDB(Optional ByVal lKey As Int32 = -1) As Boolean

        ' Example: an object loaded as item 7 in Normal state calling CopyFromDB(7) makes no
        ' query, gets ID -1 and Copy state, and its next SaveToDB inserts a new row with the same
        ' values and a new ID.
        If lKey < 0 Then
            lKey = lDeskTopItemID
        End If

        If lKey < 0 Then Return False

        ' A Changed object with the same key does not take this branch; it is reloaded below, so
        ' unsaved edits are dropped before the copy.
        If lKey = lDeskTopItemID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Normal Then
            lDeskTopItemID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Copy

            Return True
        ElseIf LoadFromDB(lKey) Then
            lDeskTopItemID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Copy

            Return True
        Else
            ' When the load fails, LoadFromDB has already cleared the object and set the error
            ' text.
            Return False
        End If

    End Function

    '保存数据
    Public Function SaveToDB() As Boolean

        On Error GoTo L2
        Dim strSQL As String

        If G_objService.DB_IsConnect() Then
            ' The status picks the statement: Copy inserts, Changed updates by the current ID, and
            ' Normal succeeds without touching the database. Any other state, such as Deleted, is
            ' reported as an error.
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.Copy
                    strSQL = GetInsertSQL()
                    ' The new key comes back from the service. A value of zero or less counts as a
                    ' failed insert; that value stays in the ID field and the status stays Copy,
                    ' so a later save tries the insert again.
                    lDeskTopItemID = G_objService.DB_GetInsertID(strSQL, False)

                    If lDeskTopItemID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Normal
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L2
                    End If

                Case CalvoBex.SysConst.SysObjStatusConstants.Changed
                    strSQL = GetUpdateSQL()
                    ' After a successful update the object is Normal again, so repeating SaveToDB
                    ' without further edits issues no statement.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Normal
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L2
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.Normal
                    Return True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L2
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L2
        End If

L2:
        strErrorMsg = strErrorMsg & ErrorToString
        Return False

    End Function

        '删除数据
    Public Function Delete(Optional ByVal lKey As Int32 = -1) As Boolean

        On Error GoTo L1
        Dim strSQL As String

        ' Deletes by the given key or the current ID. The key need not be this object's row, yet
        ' after any successful delete this object is cleared.
        If lKey < 0 Then
            lKey = lDeskTopItemID
        End If

        ' Without a usable key the call fails with a prompt message and changes nothing else.
        If lKey < 0 Then
            Dim bRnt As Boolean = False

            strErrorMsg = "请输入编号!"

            Return bRnt
        End If

        Delete = False

        If G_objService.DB_IsConnect() Then
            strSQL = "Delete From SysDeskTopItem Where DeskTopItemID= " & lKey

            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' ClearData below sets Copy again and empties the fields, so after a delete a
                ' SaveToDB would insert the empty values as a new row.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Copy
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

        ClearData()

        Return Delete

L1:
        strErrorMsg = strErrorMsg & ErrorToString
        Return False
    End Function

        '从数据库中导数据
    Private Function LoadDataFromDB(ByVal lKey As Int32) As Boolean

        On Error GoTo L0
        Dim rs As Recordset
        Dim bFound As Boolean

        ' The key is an Int32 joined into the statement text, so only digits and a sign can reach
        ' the SQL here.
        rs = G_objService.DB_ExecSelectSQL("Select * From SysDeskTopItem Where DeskTopItemID = " & lKey, False)
        ' No matching row returns False without error text; LoadFromDB turns that into a cleared
        ' object.
        If rs.EOF Then
            bFound = False
            rs.Close()
            Return bFound
        End If

        bFound = True

        ' Values are written to the private fields, not through the properties, so loading never
        ' calls ChangeObjStatus.
        lDeskTopItemID = G_objService.SB_MyVal(rs.Fields("DeskTopItemID").Value)
        strItemName = G_objService.SB_MyTrim(rs.Fields("ItemName").Value)
        strItemDesc = G_objService.SB_MyTrim(rs.Fields("ItemDesc").Value)
        lValidFlag = G_objService.SB_MyVal(rs.Fields("ValidFlag").Value)
        strItemURL = G_objService.SB_MyTrim(rs.Fields("ItemURL").Value)
        lItemCapIndex = G_objService.SB_MyVal(rs.Fields("ItemCapIndex").Value)
        lOrderIndex = G_objService.SB_MyVal(rs.Fields("OrderIndex").Value)
        lPreLevel = G_objService.SB_MyVal(rs.Fields("PreLevel").Value)
        cDefWidth = G_objService.SB_MyVal(rs.Fields("DefWidth").Value)
        cDefHeight = G_objService.SB_MyVal(rs.Fields("DefHeight").Value)
        strDefPrvSQL = G_objService.SB_MyTrim(rs.Fields("DefPrvSQL").Value)
        rs.Close()

        Return bFound

L0:
        strErrorMsg = strErrorMsg & ErrorToString
        ' The recordset is closed only if it exists and is open, since the error may come before
        ' or after the select returns.
        If Not rs Is Nothing AndAlso rs.State = ObjectStateEnum.adStateOpen Then rs.Close()
        Return False

    End Function

        '得到更新SQL语句
    Private Function GetUpdateSQL() As String

        Dim strSQL As String

        ' Writes every column except the key, whether or not it changed. Text values are quoted
        ' after passing through SB_FormatSQLString, and integers are written bare.
        strSQL = "Update SysDeskTopItem Set "

        strSQL = strSQL & "ItemName='" & G_objService.SB_FormatSQLString(strItemName) & "',"
        strSQL = strSQL & "ItemDesc='" & G_objService.SB_FormatSQLString(strItemDesc) & "',"
        strSQL = strSQL & "ValidFlag=" & lValidFlag & ","
        strSQL = strSQL & "ItemURL='" & G_objService.SB_FormatSQLString(strItemURL) & "',"
        strSQL = strSQL & "ItemCapIndex=" & lItemCapIndex & ","
        strSQL = strSQL & "OrderIndex=" & lOrderIndex & ","
        strSQL = strSQL & "PreLevel=" & lPreLevel & ","
        ' Decimal width and height are turned into text with the invariant culture, so the
        ' decimal separator is always a point.
        strSQL = strSQL & "DefWidth=" & cDefWidth.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        strSQL = strSQL & "DefHeight=" & cDefHeight.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        strSQL = strSQL & "DefPrvSQL='" & G_objService.SB_FormatSQLString(strDefPrvSQL) & "'"

        ' The WHERE clause uses the current ID, so the object must hold the key of an existing
        ' row. After ClearData or CopyFromDB it is -1 and the update would match no row.
        strSQL = strSQL & " Where DeskTopItemID=" & lDeskTopItemID

        GetUpdateSQL = strSQL
    End Function

        '得到新增时的SQL语句
    Private Function GetInsertSQL() As String

        Dim strSQL As String

        ' The key column is left out so the database assigns it and SaveToDB reads it back with
        ' DB_GetInsertID. The ten column names here and the ten values below must stay in the same
        ' order.
        strSQL = "Insert Into SysDeskTopItem ("
        strSQL = strSQL & "ItemName,"
        strSQL = strSQL & "ItemDesc,"
        strSQL = strSQL & "ValidFlag,"
        strSQL = strSQL & "ItemURL,"
        strSQL = strSQL & "ItemCapIndex,"
        strSQL = strSQL & "OrderIndex,"
        strSQL = strSQL & "PreLevel,"
        strSQL = strSQL & "DefWidth,"
        strSQL = strSQL & "DefHeight,"
        strSQL = strSQL & "DefPrvSQL"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strItemName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strItemDesc) & "',"
        strSQL = strSQL & lValidFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strItemURL) & "',"
        strSQL = strSQL & lItemCapIndex & ","
        strSQL = strSQL & lOrderIndex & ","
        strSQL = strSQL & lPreLevel & ","
        strSQL = strSQL & cDefWidth.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        strSQL = strSQL & cDefHeight.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDefPrvSQL) & "'"
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function

        '清空数据
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Returns the object to the state of a new instance: Copy status and ID -1, so the next
        ' save inserts and calls to LoadFromDB or Delete without a key fail. The error message is
        ' not reset.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Copy

        lDeskTopItemID = -1
        strItemName = ""
        strItemDesc = ""
        lValidFlag = 0
        strItemURL = ""
        lItemCapIndex = 0
        lOrderIndex = 0
        lPreLevel = 0
        cDefWidth = 0
        cDefHeight = 0
        strDefPrvSQL = ""
    End Sub

        '缺省初始化
    Private Sub SetDefaultNew()
        ClearData()
    End Sub

        '改变原始状态
    Private Sub ChangeObjStatus()
        ' Only Normal becomes Changed. A Copy object stays Copy so it is still inserted, Changed
        ' stays Changed, and Deleted stays Deleted so SaveToDB keeps rejecting it.
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.Copy
            Case CalvoBex.SysConst.SysObjStatusConstants.Changed
            Case CalvoBex.SysConst.SysObjStatusConstants.Normal
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Changed
            Case CalvoBex.SysConst.SysObjStatusConstants.Deleted
        End Select
    End Sub

        ' 生成用户配置
    Public Function MakeAddToUser(ByVal lMyPreviligeID As Int32, ByVal lMyDeskTopItemID As Int32, _
        ByVal lRowIdx As Int32, ByVal lColIdx As Int32) As Boolean
        ' A separate instance loads the template item, so this object's own fields and status are
        ' not altered.
        Dim objDskIt As New SysDeskTopItem
        Dim objDskUse As SysDeskTopUser

        objDskIt.SetService(G_objService)
        ' If the item key has no row, no placement is written and False is returned.
        If objDskIt.LoadFromDB(lMyDeskTopItemID) Then
            objDskUse = New SysDeskTopUser
            objDskUse.SetService(G_objService)
            objDskUse.DeskTopItemID = lMyDeskTopItemID
            objDskUse.PreviligeID = lMyPreviligeID
            ' The placement copies the item's default height, width and SQL text; the column index
            ' is stored as the placement's OrderIndex.
            objDskUse.ItemHeight = objDskIt.DefHeight
            objDskUse.ItemWidth = objDskIt.DefWidth
            objDskUse.ItemPrvSQL = objDskIt.DefPrvSQL
            objDskUse.RowIndex = lRowIdx
            objDskUse.OrderIndex = lColIdx
            ' The result is the placement's own SaveToDB result; any error text stays on that
            ' placement object and is not copied here.
            Return objDskUse.SaveToDB()
        Else
            Return False
        End If
    End Function

        ' 获得下一行、列
    Private Function SubGetDefRowCol(ByVal lMyPreviligeID As Int32, ByVal lDefWid As Decimal, _
        ByRef lRowIdx As Int32, ByRef lColIdx As Int32) As Boolean
        Dim rsTemp As Recordset
        Dim lStartCol, lStartRow As Int32

        lStartRow = -1
        lStartCol = -1

        rsTemp = G_objService.DB_ExecSelectSQL("Select * From SysDeskTopUser,SysDeskTopItem Where SysDeskTopUser.DeskTopItemID=SysDeskTopItem.DeskTopItemID And SysDeskTopUser.PreviligeID=" & lMyPreviligeID, False)
        While Not rsTemp.EOF
            rsTemp.MoveNext()
        End While
    End Function
End Class
