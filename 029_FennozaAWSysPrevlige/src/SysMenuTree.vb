' Maps one row of the SysMenuTree table, keyed by TreeItemNo, onto an object that tracks whether
' it still matches the database. LoadFromDB fills the private fields through LoadDataFromDB and
' marks the object LoadedOK. Property setters call ChangeObjStatus, which moves LoadedOK to
' Changed. SaveToDB then uses that status to choose GetInsertSQL, GetUpdateSQL or no write at all.
' Every database method goes through G_objService, which SetService assigns only when it is
' connected. Failures add text to strErrorMsg, which callers read through ErrorMessage.
Option Strict Off
Option Explicit On

Imports System
Imports VB = Microsoft.VisualBasic 
Imports ADODB
Imports System.Math


Public Class SysMenuTree
    Inherits CalvoBex.SysBaseCargo

    ' 系统部分

    ' 架构部分
    Public Sub New()
        ' The base constructor runs first, then SetDefaultNew empties every field and sets status
        ' New, so a fresh object is inserted by SaveToDB rather than updated.
        MyBase.new()
        Call SetDefaultNew()
    End Sub

    '设置数据服务器
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        ' An unconnected server is rejected and the previously assigned G_objService stays in
        ' place, so a False return leaves earlier wiring untouched.
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    ' 类属性定义
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' The setter writes the status directly without ChangeObjStatus, so a caller can force
            ' a state; for example, setting Changed on a LoadedOK object makes the next SaveToDB
            ' run an UPDATE.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    Private strErrorMsg As String
    ''' <summary>
    ''' ClearData never resets strErrorMsg, and the failure paths append ErrorToString to it, so
    ''' text from an earlier failed call can still be present after later calls.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    Private strTreeItemNo As String
    ''' <summary>
    ''' Unlike the other setters, this one does not call ChangeObjStatus, so editing only the key on
    ''' a LoadedOK object leaves it LoadedOK and SaveToDB writes nothing. GetUpdateSQL uses the
    ''' current key in its WHERE clause, so a new key plus another edit updates the row under the
    ''' new key, not the old one.
    ''' </summary>
    Public Property TreeItemNo() As String
        Get
            TreeItemNo = strTreeItemNo
        End Get
        Set(ByVal Value As String)
            strTreeItemNo = Value
        End Set
    End Property

    Private lItemMstType As Integer
    '菜单表类型(1的话直接是得到系统菜单表中数据，
    '否则select count(ExeName) from SysMenuTree where TreeItemNo = '$<param3>，<param3>表示大于子系统定义的菜单类型的菜单tree id, ExeName暂时为0)
    Public Property ItemMstType() As Integer
        Get
            ItemMstType = lItemMstType
        End Get
        Set(ByVal Value As Integer)
            ' Status changes only when the value really differs: assigning 3 to a loaded value of
            ' 3 leaves the object LoadedOK, and SaveToDB skips the write. The other data setters
            ' below follow the same rule.
            If lItemMstType <> Value Then
                lItemMstType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Private strItemName As String
    Public Property ItemName() As String
        Get
            ItemName = strItemName
        End Get
        Set(ByVal Value As String)
            If strItemName <> Value Then
                strItemName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Private strFatherNo As String
    Public Property FatherNo() As String
        Get
            FatherNo = strFatherNo
        End Get
        Set(ByVal Value As String)
            If strFatherNo <> Value Then
                strFatherNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Private strItemURL As String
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

    Private strAttSQL As String
    Public Property AttSQL() As String
        Get
            AttSQL = strAttSQL
        End Get
        Set(ByVal Value As String)
            If strAttSQL <> Value Then
                strAttSQL = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Private lCaptionIdx As Integer
    Public Property CaptionIdx() As Integer
        Get
            CaptionIdx = lCaptionIdx
        End Get
        Set(ByVal Value As Integer)
            If lCaptionIdx <> Value Then
                lCaptionIdx = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Private lValidFlag As Integer
    Public Property ValidFlag() As Integer
        Get
            ValidFlag = lValidFlag
        End Get
        Set(ByVal Value As Integer)
            If lValidFlag <> Value Then
                lValidFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Private lSubLevel As Integer
    Public Property SubLevel() As Integer
        Get
            SubLevel = lSubLevel
        End Get
        Set(ByVal Value As Integer)
            If lSubLevel <> Value Then
                lSubLevel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '软件执行文件名称，为了兼容就软件配置工具，所以暂时不要用这个东西，改用相关配置表
    Private strExeName As String
    Public Property ExeName() As String
        Get
            ExeName = strExeName
        End Get
        Set(ByVal Value As String)
            If strExeName <> Value Then
                strExeName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Private strItemIMG As String
    Public Property ItemIMG() As String
        Get
            ItemIMG = strItemIMG
        End Get
        Set(ByVal Value As String)
            If strItemIMG <> Value Then
                strItemIMG = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Private lOrderIndex As Integer
    Public Property OrderIndex() As Integer
        Get
            OrderIndex = lOrderIndex
        End Get
        Set(ByVal Value As Integer)
            If lOrderIndex <> Value Then
                lOrderIndex = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Private lPvValIndex As Integer
    Public Property PvValIndex() As Integer
        Get
            PvValIndex = lPvValIndex
        End Get
        Set(ByVal Value As Integer)
            If lPvValIndex <> Value Then
                lPvValIndex = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Private lPvBitIndex As Integer
    Public Property PvBitIndex() As Integer
        Get
            PvBitIndex = lPvBitIndex
        End Get
        Set(ByVal Value As Integer)
            If lPvBitIndex <> Value Then
                lPvBitIndex = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Private lExpandType As Integer
    Public Property ExpandType() As Integer
        Get
            ExpandType = lExpandType
        End Get
        Set(ByVal Value As Integer)
            If lExpandType <> Value Then
                lExpandType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Private lPrvShowFlag As Integer
    Public Property PrvShowFlag() As Integer
        Get
            PrvShowFlag = lPrvShowFlag
        End Get
        Set(ByVal Value As Integer)
            If lPrvShowFlag <> Value Then
                lPrvShowFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' An empty key falls back to the object's own TreeItemNo; if both are empty, it returns False
    ''' without touching the fields or the error text.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal strKey As String = "") As Boolean
        On Error GoTo L1

        ' 没有主键则返回
        If strKey = "" Then
            strKey = strTreeItemNo
        End If
        If strKey = "" Then
            Return False
        End If

        ' 读取数据
        LoadFromDB = False
        ' The connection is checked on every call, not only in SetService, because the server may
        ' disconnect after it was assigned.
        If G_objService.DB_IsConnect Then
            ' 读取数据
            If LoadDataFromDB(strKey) = False Then
                ' A key with no matching row also ends at L1, so a failed lookup wipes whatever
                ' data the object held before the call.
                GoTo L1
            End If
            ' LoadDataFromDB has already set the key from the row after SB_MyTrim; here it is
            ' overwritten with the key string exactly as passed in.
            strTreeItemNo = strKey
            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' 设置状态
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_LoadedOK
        Exit Function

L1:
        ' ClearData resets all fields and sets status New, so after any failed load the object is
        ' blank and a later SaveToDB would attempt an INSERT.
        Call ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Loads a row and then marks it New, so SaveToDB inserts a duplicate instead of updating.
    ''' Because the TreeItemNo setter leaves the status alone, a caller can assign a new key after
    ''' copying and still get an INSERT under that key.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal strKey As String = "") As Boolean
        If Len(strKey) = 0 Then
            strKey = strTreeItemNo
        End If
        If Len(strKey) = 0 Then
            CopyFromDB = False
        Else
            ' When the object already holds this key in the LoadedOK state, no database read
            ' happens and only the status is flipped. Any other state, including Changed, reloads
            ' from the database and discards unsaved edits.
            If strKey = strTreeItemNo And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_LoadedOK Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_New
                CopyFromDB = True
            Else
                If LoadFromDB(strKey) Then
                    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_New
                    CopyFromDB = True
                Else
                    CopyFromDB = False
                End If
            End If
        End If
    End Function

    Public Function SaveToDB() As Boolean
        Dim strSQL As String

        On Error GoTo L2

        If G_objService.DB_IsConnect Then
            ' 更新数据库
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_New

                    ' 插入数据库
                    strSQL = GetInsertSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        ' After a successful write the object is LoadedOK again, so a second
                        ' SaveToDB with no edits in between does nothing.
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_LoadedOK
                        SaveToDB = True
                        Exit Function
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L2
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Changed

                    ' 更新数据库
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_LoadedOK
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L2
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_LoadedOK
                    Return True
                ' Deleted and any other status end here as an error; ChangeObjStatus never moves a
                ' Deleted object out of that state.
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
        ' The message set just before the jump is kept, and the text of any runtime error is
        ' appended to it.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function


    ''' <summary>
    ''' Deletes the row for the given key, or for the object's own key when none is given. On
    ''' success this object is cleared even when the key named another row: Delete("B") on an object
    ''' holding "A" removes row "B" and blanks "A".
    ''' </summary>
    Public Function Delete(Optional ByVal strKey As String = "") As Boolean
        Dim strSQL As String
        Dim bRtn As Boolean

        strSQL = ""
        On Error GoTo L1

        If Len(strKey) = 0 Then
            strKey = strTreeItemNo
        End If

        ' 没有主键则返回
        If Len(strKey) = 0 Then
            ' This early exit replaces the message instead of appending to it, and it skips L1.
            bRtn = False
            strErrorMsg = "请输入编号!"
            Return bRtn
        End If

        ' 初始设置
        Delete = False
        If G_objService.DB_IsConnect Then
            ' 删除SQL
            strSQL = strSQL & "Delete SysMenuTree"
            ' The key passes through SB_FormatSQLString inside the quotes, as every string value
            ' does in the generated statements.
            strSQL = strSQL & " Where TreeItemNo= '" & G_objService.SB_FormatSQLString(strKey) & "'"

            ' 删除数据库
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' Setting New here is repeated by ClearData below, which resets status to New
                ' along with every field.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_New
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

        ' 清除成员变量
        Call ClearData(False)

        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Reads only the first row returned for the key. An empty result returns False without setting
    ''' a message, so a not-found load shows only what was already in strErrorMsg. String columns
    ''' pass through SB_MyTrim and numeric ones through SB_MyVal before they are stored.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal strKey As String) As Boolean
        Dim rst As ADODB.Recordset

        On Error GoTo L0

        ' 打开数据
        rst = G_objService.DB_ExecSelectSQL("Select * From SysMenuTree Where TreeItemNo ='" & G_objService.SB_FormatSQLString(strKey) & "'", False)
        If rst.EOF Then
            rst.Close()
            LoadDataFromDB = False
            Exit Function
        End If

        ' 存入成员变量
        LoadDataFromDB = True

        ' Fields are assigned directly rather than through the properties, so loading does not
        ' trigger ChangeObjStatus.
        strTreeItemNo = G_objService.SB_MyTrim(rst.Fields("TreeItemNo").Value)
        lItemMstType = G_objService.SB_MyVal(rst.Fields("ItemMstType").Value)
        strItemName = G_objService.SB_MyTrim(rst.Fields("ItemName").Value)
        strFatherNo = G_objService.SB_MyTrim(rst.Fields("FatherNo").Value)
        strItemURL = G_objService.SB_MyTrim(rst.Fields("ItemURL").Value)
        strAttSQL = G_objService.SB_MyTrim(rst.Fields("AttSQL").Value)
        lCaptionIdx = G_objService.SB_MyVal(rst.Fields("CaptionIdx").Value)
        lValidFlag = G_objService.SB_MyVal(rst.Fields("ValidFlag").Value)
        lSubLevel = G_objService.SB_MyVal(rst.Fields("SubLevel").Value)
        strExeName = G_objService.SB_MyTrim(rst.Fields("ExeName").Value)
        strItemIMG = G_objService.SB_MyTrim(rst.Fields("ItemIMG").Value)
        lOrderIndex = G_objService.SB_MyVal(rst.Fields("OrderIndex").Value)
        lPvValIndex = G_objService.SB_MyVal(rst.Fields("PvValIndex").Value)
        lPvBitIndex = G_objService.SB_MyVal(rst.Fields("PvBitIndex").Value)
        lExpandType = G_objService.SB_MyVal(rst.Fields("ExpandType").Value)
        lPrvShowFlag = G_objService.SB_MyVal(rst.Fields("PrvShowFlag").Value)
        rst.Close()
        Exit Function

L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' rst can still be Nothing if the select call itself raised the error, so it is checked
        ' before its State is read.
        If Not rst Is Nothing AndAlso rst.State = ADODB.ObjectStateEnum.adStateOpen Then rst.Close()
        Return False
    End Function

    ''' <summary>
    ''' Writes all 15 non-key columns whether or not each one changed, so an edit to a single
    ''' property rewrites the whole row from the object's current fields. String columns are quoted
    ''' and integer columns are concatenated unquoted.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update SysMenuTree Set "
        strSQL = strSQL & "ItemMstType=" & lItemMstType & ","
        strSQL = strSQL & "ItemName='" & G_objService.SB_FormatSQLString(strItemName) & "',"
        strSQL = strSQL & "FatherNo='" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSQL = strSQL & "ItemURL='" & G_objService.SB_FormatSQLString(strItemURL) & "',"
        strSQL = strSQL & "AttSQL='" & G_objService.SB_FormatSQLString(strAttSQL) & "',"
        strSQL = strSQL & "CaptionIdx=" & lCaptionIdx & ","
        strSQL = strSQL & "ValidFlag=" & lValidFlag & ","
        strSQL = strSQL & "SubLevel=" & lSubLevel & ","
        strSQL = strSQL & "ExeName='" & G_objService.SB_FormatSQLString(strExeName) & "',"
        strSQL = strSQL & "ItemIMG='" & G_objService.SB_FormatSQLString(strItemIMG) & "',"
        strSQL = strSQL & "OrderIndex=" & lOrderIndex & ","
        strSQL = strSQL & "PvValIndex=" & lPvValIndex & ","
        strSQL = strSQL & "PvBitIndex=" & lPvBitIndex & ","
        strSQL = strSQL & "ExpandType=" & lExpandType & ","
        ' The last column has no trailing comma, so a column added after it must add the separator
        ' here.
        strSQL = strSQL & "PrvShowFlag=" & lPrvShowFlag & ""
        strSQL = strSQL & " Where TreeItemNo='" & G_objService.SB_FormatSQLString(strTreeItemNo) & "'"

        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' The column list and the Values list must stay in the same order, 16 entries each. A new
    ''' column also needs matching lines in GetUpdateSQL, LoadDataFromDB and ClearData.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into SysMenuTree ("
        strSQL = strSQL & "TreeItemNo,"
        strSQL = strSQL & "ItemMstType,"
        strSQL = strSQL & "ItemName,"
        strSQL = strSQL & "FatherNo,"
        strSQL = strSQL & "ItemURL,"
        strSQL = strSQL & "AttSQL,"
        strSQL = strSQL & "CaptionIdx,"
        strSQL = strSQL & "ValidFlag,"
        strSQL = strSQL & "SubLevel,"
        strSQL = strSQL & "ExeName,"
        strSQL = strSQL & "ItemIMG,"
        strSQL = strSQL & "OrderIndex,"
        strSQL = strSQL & "PvValIndex,"
        strSQL = strSQL & "PvBitIndex,"
        strSQL = strSQL & "ExpandType,"
        strSQL = strSQL & "PrvShowFlag"
        strSQL = strSQL & ") Values("
        ' The key is written from strTreeItemNo, so a key assigned after CopyFromDB is the one the
        ' new row receives.
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTreeItemNo) & "',"
        strSQL = strSQL & lItemMstType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strItemName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strItemURL) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAttSQL) & "',"
        strSQL = strSQL & lCaptionIdx & ","
        strSQL = strSQL & lValidFlag & ","
        strSQL = strSQL & lSubLevel & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strExeName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strItemIMG) & "',"
        strSQL = strSQL & lOrderIndex & ","
        strSQL = strSQL & lPvValIndex & ","
        strSQL = strSQL & lPvBitIndex & ","
        strSQL = strSQL & lExpandType & ","
        ' The final value has no trailing comma because the closing parenthesis follows.
        strSQL = strSQL & "" & lPrvShowFlag & ""
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Resets the status to New as well as the data, so a cleared object saves as an INSERT.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_New

        strTreeItemNo = ""
        lItemMstType = 0
        strItemName = ""
        strFatherNo = ""
        strItemURL = ""
        strAttSQL = ""
        lCaptionIdx = 0
        lValidFlag = 0
        lSubLevel = 0
        strExeName = ""
        strItemIMG = ""
        lOrderIndex = 0
        lPvValIndex = 0
        lPvBitIndex = 0
        lExpandType = 0
        lPrvShowFlag = 0

    End Sub

    Private Sub SetDefaultNew()
        Call ClearData(False)
    End Sub

    ''' <summary>
    ''' Only LoadedOK moves to Changed. A New object stays New, so edits made before its first save
    ''' still produce an INSERT. Changed and Deleted are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_New
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Changed
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_LoadedOK
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Changed
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Deleted
        End Select
    End Sub

End Class
