Option Strict Off
Option Explicit On

Imports Fennoza.CalvoBex.SysConst

''' <summary>
''' Holds one row of table MMSInPreItem in private fields and moves it to and from the database
''' through the inherited service object G_objService, which must be connected before any load, save
''' or delete. A status field drives saving: the constructor and ClearData start at NEW, LoadFromDB
''' sets LOADED, any setter that really changes a value turns LOADED into CHANGED, and SaveToDB then
''' sends the SQL from GetInsertSQL, from GetUpdateSQL, or nothing. CopyFromDB loads a row and turns
''' it back to NEW, so the next save inserts a new row with the same values. Every failing method
''' returns False and appends text to the message read through ErrorMessage.
''' </summary>
Public Class MMSInPreItem
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Persistence state read by SaveToDB; only ChangeObjStatus, the load, save, copy, delete and
    ''' clear methods, and the ObjStatus setter move it.
    ''' </summary>
    Dim lObjStatus As SysObjStatusConstants

    '//+++++发生错误时的错误信息+++++++++++++++++++++++++++++++++++++++++++++++++
    Dim strErrorMsg As String

    '//+++++Properties++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Dim lInPreItemID As Integer
    Dim lInPreMainID As Integer
    Dim lInPreItemQty As Integer
    Dim cInPreItemPri As Decimal
    ''' <summary>
    ''' Stored as given and never computed here, so setting the quantity or price leaves the amount
    ''' unchanged.
    ''' </summary>
    Dim cInPreItemAmount As Decimal
    Dim strInPreItemCargoNo As String
    Dim strInPreItemNote As String
    Dim lHBillID As Integer
    Dim lOrderBillID As Integer
    Dim lInPrePackageQty As Integer
    Dim lInItemID As Integer
    Dim lInPreQtyPerPackage As Integer
    Dim strInPreItemColor As String
    Dim strInPreItemPkgPackge As String
    Dim strInPreItemPackge As String

    '#####初始化对象(设置默认值)###################################################
    Public Sub New()
        ' Starts every new object in the same state as ClearData: status NEW, row ID -1, so a
        ' first SaveToDB inserts.
        SetDefaultNew()
    End Sub

    '########################################################################
    '设置一个运行用的 Service 对象
    Public Function SetService(objSvc As CalvoBex.SysServer) As Boolean
        ' A service that is not connected is refused and G_objService keeps whatever it held
        ' before.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    '########################################################################
    '对象状态
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(lStatus As SysObjStatusConstants)
            ' Writes the status directly without going through ChangeObjStatus, so callers can
            ' force any state, including LOADED after edits, which makes SaveToDB skip writing
            ' them.
            If lObjStatus = lStatus Then Return
            lObjStatus = lStatus
        End Set
    End Property

    '########################################################################
    Public ReadOnly Property ErrorMessage() As String
        Get
            ' Messages from failed calls are appended, and nothing in this class resets the text,
            ' so it can hold several errors from earlier calls.
            ErrorMessage = strErrorMsg
        End Get
    End Property
    Public Property InPreItemID() As Integer
        Get
            InPreItemID = lInPreItemID
        End Get
        Set(value As Integer)
            ' Unlike the other setters this does not mark the object changed; the ID only picks
            ' which row GetUpdateSQL targets and which key the load, copy and delete methods use
            ' by default.
            lInPreItemID = value
        End Set
    End Property

    Public Property InPreMainID() As Integer
        Get
            InPreMainID = lInPreMainID
        End Get
        Set(lValue As Integer)
            ' Each setter marks the object only on a real change: a loaded item with quantity 5
            ' stays LOADED when 5 is set again and becomes CHANGED when 6 is set.
            If lInPreMainID <> lValue Then
                lInPreMainID = lValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InPreItemQty() As Integer
        Get
            InPreItemQty = lInPreItemQty
        End Get
        Set(lValue As Integer)
            If lInPreItemQty <> lValue Then
                lInPreItemQty = lValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InPreItemPri() As Decimal
        Get
            InPreItemPri = cInPreItemPri
        End Get
        Set(cValue As Decimal)
            If cInPreItemPri <> cValue Then
                cInPreItemPri = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InPreItemAmount() As Decimal
        Get
            InPreItemAmount = cInPreItemAmount
        End Get
        Set(cValue As Decimal)
            If cInPreItemAmount <> cValue Then
                cInPreItemAmount = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InPreItemCargoNo() As String
        Get
            InPreItemCargoNo = strInPreItemCargoNo
        End Get
        Set(strValue As String)
            ' VB string comparison treats Nothing and an empty string as equal, so swapping one
            ' for the other does not mark the object changed.
            If strInPreItemCargoNo <> strValue Then
                strInPreItemCargoNo = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InPreItemNote() As String
        Get
            InPreItemNote = strInPreItemNote
        End Get
        Set(strValue As String)
            If strInPreItemNote <> strValue Then
                strInPreItemNote = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HBillID() As Integer
        Get
            HBillID = lHBillID
        End Get
        Set(lValue As Integer)
            If lHBillID <> lValue Then
                lHBillID = lValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderBillID() As Integer
        Get
            OrderBillID = lOrderBillID
        End Get
        Set(lValue As Integer)
            If lOrderBillID <> lValue Then
                lOrderBillID = lValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InPrePackageQty() As Integer
        Get
            InPrePackageQty = lInPrePackageQty
        End Get
        Set(lValue As Integer)
            If lInPrePackageQty <> lValue Then
                lInPrePackageQty = lValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemID() As Integer
        Get
            InItemID = lInItemID
        End Get
        Set(lValue As Integer)
            If lInItemID <> lValue Then
                lInItemID = lValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InPreQtyPerPackage() As Integer
        Get
            InPreQtyPerPackage = lInPreQtyPerPackage
        End Get
        Set(lValue As Integer)
            If lInPreQtyPerPackage <> lValue Then
                lInPreQtyPerPackage = lValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InPreItemColor() As String
        Get
            InPreItemColor = strInPreItemColor
        End Get
        Set(strValue As String)
            If strInPreItemColor <> strValue Then
                strInPreItemColor = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InPreItemPkgPackge() As String
        Get
            InPreItemPkgPackge = strInPreItemPkgPackge
        End Get
        Set(strValue As String)
            If strInPreItemPkgPackge <> strValue Then
                strInPreItemPkgPackge = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InPreItemPackge() As String
        Get
            InPreItemPackge = strInPreItemPackge
        End Get
        Set(strValue As String)
            If strInPreItemPackge <> strValue Then
                strInPreItemPackge = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '########################################################################
    ' *Method LoadFromDB
    ' * 读取数据, Opt Key 若素引值=-1时就为用已有ID键值读取.
    ' * 若Key不等于-1时, 将键值取代原有的ID键值.
    '/
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Any runtime error in the database call jumps to L1, which also wipes the object's data.
        On Error GoTo L1

        ' The default key -1, or any negative key, falls back to the current row ID; after
        ' ClearData that ID is -1, so the call returns False at once without touching the error
        ' message.
        If lKey < 0 Then lKey = lInPreItemID
        If lKey < 0 Then Return False

        LoadFromDB = False
        If G_objService.DB_IsConnect() Then
            If LoadDataFromDB(lKey) Then
                lInPreItemID = lKey
                LoadFromDB = True
            Else
                ' No matching row is handled like an error: the object is cleared and the text of
                ' the current error is appended.
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Only reached after a successful read, so a freshly loaded object never counts as
        ' changed.
        lObjStatus = SysObjStatusConstants.SYS_OBJ_STATUS_LOADED

        Return LoadFromDB
L1:
        ' A failed load resets every field and sets status NEW and ID -1, so unsaved edits held in
        ' this object are lost.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    '#####拷贝一记录对象###########################################################
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        If lKey < 0 Then lKey = lInPreItemID
        If lKey < 0 Then Return False

        ' If the object already holds this row unchanged, the database is not read again; the row
        ' ID is dropped as after a load, so the copy no longer points at the source row.
        If lKey = lInPreItemID And lObjStatus = SysObjStatusConstants.SYS_OBJ_STATUS_LOADED Then
            lInPreItemID = -1
            lObjStatus = SysObjStatusConstants.SYS_OBJ_STATUS_NEW
            Return True
        Else
            ' On failure LoadFromDB has already cleared the object and recorded the error, so
            ' nothing more is needed here.
            Dim bResult As Boolean = LoadFromDB(lKey)
            If bResult Then
                ' Dropping the ID and setting NEW makes the next SaveToDB insert a new row instead
                ' of updating the source row.
                lInPreItemID = -1
                lObjStatus = SysObjStatusConstants.SYS_OBJ_STATUS_NEW
                CopyFromDB = True
            Else
                Return False
            End If
        End If
    End Function

    '########################################################################
    ' *Method SaveToDB Opt
    ' * 增加或保存记录
    '/
    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        Dim strSQL As String

        If G_objService.DB_IsConnect() Then
            ' The status chooses the action: NEW inserts, CHANGED updates, LOADED writes nothing,
            ' and DELETED or any other value fails.
            Select Case lObjStatus
                Case SysObjStatusConstants.SYS_OBJ_STATUS_NEW
                    strSQL = GetInsertSQL
                    ' The new key comes from the service after the insert; only a value above 0
                    ' counts as success, and a failed insert leaves that returned value in the ID
                    ' with status still NEW.
                    lInPreItemID = G_objService.DB_GetInsertID(strSQL, False)
                    If lInPreItemID > 0 Then
                        lObjStatus = SysObjStatusConstants.SYS_OBJ_STATUS_LOADED
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.SYS_OBJ_STATUS_CHANGED
                    strSQL = GetUpdateSQL()
                    ' The UPDATE targets the current row ID, so that ID must still point at the
                    ' loaded row.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.SYS_OBJ_STATUS_LOADED
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' Nothing has changed since the last load or save, so this counts as success
                ' without touching the database.
                Case SysObjStatusConstants.SYS_OBJ_STATUS_LOADED
                    SaveToDB = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Leaves with the True set in whichever case succeeded.
        Exit Function

L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    '########################################################################
    ' *Method Delete Opt
    ' * 删除一个记录, Optional ain By Key 若 Key = -1则以 当前ID键为条件.
    '/
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        If lKey < 0 Then lKey = lInPreItemID

        ' Unlike the other failures, this replaces the error message instead of appending to it.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect Then
            ' The key may differ from the row this object holds; example: with row 7 loaded,
            ' Delete(9) removes row 9 and still clears this object below.
            Dim strSQL As String = "Delete From MMSInPreItem Where InPreItemID= " & lKey

            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysObjStatusConstants.SYS_OBJ_STATUS_NEW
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

        ' After a successful delete the object is reset to its new state, with status NEW and ID
        ' -1.
        ClearData()

        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    '########################################################################
    ' *Method LoadDataFromDB
    ' * 从数据库读取一个记录到数据
    '/
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim mrc As ADODB.Recordset = Nothing

        ' The key is the only filter; the row ID field itself is not set here but by LoadFromDB
        ' after success.
        mrc = G_objService.DB_ExecSelectSQL("Select * From MMSInPreItem Where InPreItemID = " & lKey, False)

        ' An empty result means no such row; no message is added here, and LoadFromDB turns this
        ' into its own failure.
        If mrc.EOF Then
            LoadDataFromDB = False
            mrc.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If

        ' Numeric columns go through SB_MyVal and text columns through SB_MyTrim; fields are
        ' written directly, bypassing the setters, so the status is not touched during a load.
        lInPreMainID = G_objService.SB_MyVal(mrc.Fields("InPreMainID").Value)
        lInPreItemQty = G_objService.SB_MyVal(mrc.Fields("InPreItemQty").Value)
        cInPreItemPri = G_objService.SB_MyVal(mrc.Fields("InPreItemPri").Value)
        cInPreItemAmount = G_objService.SB_MyVal(mrc.Fields("InPreItemAmount").Value)
        strInPreItemCargoNo = G_objService.SB_MyTrim(mrc.Fields("InPreItemCargoNo").Value)
        strInPreItemNote = G_objService.SB_MyTrim(mrc.Fields("InPreItemNote").Value)
        lHBillID = G_objService.SB_MyVal(mrc.Fields("HBillID").Value)
        lOrderBillID = G_objService.SB_MyVal(mrc.Fields("OrderBillID").Value)
        lInPrePackageQty = G_objService.SB_MyVal(mrc.Fields("InPrePackageQty").Value)
        lInItemID = G_objService.SB_MyVal(mrc.Fields("InItemID").Value)
        lInPreQtyPerPackage = G_objService.SB_MyVal(mrc.Fields("InPreQtyPerPackage").Value)
        strInPreItemColor = G_objService.SB_MyTrim(mrc.Fields("InPreItemColor").Value)
        strInPreItemPkgPackge = G_objService.SB_MyTrim(mrc.Fields("InPreItemPkgPackge").Value)
        strInPreItemPackge = G_objService.SB_MyTrim(mrc.Fields("InPreItemPackge").Value)

        mrc.Close()
        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
        If Not mrc Is Nothing AndAlso mrc.State <> ADODB.ObjectStateEnum.adStateClosed Then mrc.Close()
    End Function

    '########################################################################
    ' *Method GetUpdateSQL
    ' * 保存对象数据到数据库
    '/
    Friend Function GetUpdateSQL() As String
        Dim strSQL As String

        ' Every column is written on each update, not only the ones whose setters ran, and the row
        ' to change is the current row ID.
        strSQL = "Update MMSInPreItem Set "
        strSQL = strSQL & "InPreMainID=" & lInPreMainID & ","
        strSQL = strSQL & "InPreItemQty=" & lInPreItemQty & ","
        strSQL = strSQL & "InPreItemPri=" & cInPreItemPri & ","
        strSQL = strSQL & "InPreItemAmount=" & cInPreItemAmount & ","
        ' Text values are passed through SB_FormatSQLString and wrapped in single quotes; numbers
        ' are written bare.
        strSQL = strSQL & "InPreItemCargoNo='" & G_objService.SB_FormatSQLString(strInPreItemCargoNo) & "',"
        strSQL = strSQL & "InPreItemNote='" & G_objService.SB_FormatSQLString(strInPreItemNote) & "',"
        strSQL = strSQL & "HBillID=" & lHBillID & ","
        strSQL = strSQL & "OrderBillID=" & lOrderBillID & ","
        strSQL = strSQL & "InPrePackageQty=" & lInPrePackageQty & ","
        strSQL = strSQL & "InItemID=" & lInItemID & ","
        strSQL = strSQL & "InPreQtyPerPackage=" & lInPreQtyPerPackage & ","
        strSQL = strSQL & "InPreItemColor='" & G_objService.SB_FormatSQLString(strInPreItemColor) & "',"
        strSQL = strSQL & "InPreItemPkgPackge='" & G_objService.SB_FormatSQLString(strInPreItemPkgPackge) & "',"
        strSQL = strSQL & "InPreItemPackge='" & G_objService.SB_FormatSQLString(strInPreItemPackge) & "'"
        strSQL = strSQL & " Where InPreItemID=" & lInPreItemID

        Return strSQL
    End Function

    '########################################################################
    ' *Method GetInsertSQL
    ' * 加入对象数据到数据库
    '/
    Friend Function GetInsertSQL() As String
        Dim strSQL As String

        ' The column list must stay in the same order as the value list built below; adding a
        ' column means adding it at the same position in both, and in GetUpdateSQL and
        ' LoadDataFromDB.
        strSQL = "Insert Into MMSInPreItem ("
        strSQL = strSQL & "InPreMainID,"
        strSQL = strSQL & "InPreItemQty,"
        strSQL = strSQL & "InPreItemPri,"
        strSQL = strSQL & "InPreItemAmount,"
        strSQL = strSQL & "InPreItemCargoNo,"
        strSQL = strSQL & "InPreItemNote,"
        strSQL = strSQL & "HBillID,"
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "InPrePackageQty,"
        strSQL = strSQL & "InItemID,"
        strSQL = strSQL & "InPreQtyPerPackage,"
        strSQL = strSQL & "InPreItemColor,"
        strSQL = strSQL & "InPreItemPkgPackge,"
        strSQL = strSQL & "InPreItemPackge"
        strSQL = strSQL & ") Values("
        ' The row ID column is left out, so the database assigns it and SaveToDB reads it back
        ' from DB_GetInsertID.
        strSQL = strSQL & lInPreMainID & ","
        strSQL = strSQL & lInPreItemQty & ","
        strSQL = strSQL & cInPreItemPri & ","
        strSQL = strSQL & cInPreItemAmount & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInPreItemCargoNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInPreItemNote) & "',"
        strSQL = strSQL & lHBillID & ","
        strSQL = strSQL & lOrderBillID & ","
        strSQL = strSQL & lInPrePackageQty & ","
        strSQL = strSQL & lInItemID & ","
        strSQL = strSQL & lInPreQtyPerPackage & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInPreItemColor) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInPreItemPkgPackge) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInPreItemPackge) & "'"
        strSQL = strSQL & ")"

        Return strSQL
    End Function

    '#####清除对象数据############################################################
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        ' Resetting to NEW with ID -1 means a later SaveToDB inserts and the keyed methods find no
        ' current key.
        lObjStatus = SysObjStatusConstants.SYS_OBJ_STATUS_NEW

        lInPreItemID = -1

        ' Linked IDs reset to -1, while quantities and money reset to 0 and text to empty strings.
        lInPreMainID = -1
        lInPreItemQty = 0
        cInPreItemPri = 0
        cInPreItemAmount = 0
        strInPreItemCargoNo = ""
        strInPreItemNote = ""
        lHBillID = -1
        lOrderBillID = -1
        lInPrePackageQty = 0
        lInItemID = -1
        lInPreQtyPerPackage = 0
        strInPreItemColor = ""
        strInPreItemPkgPackge = ""
        strInPreItemPackge = ""
    End Sub

    '########################################################################
    ' *Method SetDefaultNew
    ' * 设置默认数,测试用.
    '/
    Private Sub SetDefaultNew()
        ' The defaults of a new object are exactly the cleared state.
        ClearData()
    End Sub

    '########################################################################
    ' *Method ChangeObjStatus
    ' * 改变对象状态
    '/
    Private Sub ChangeObjStatus()
        ' Only LOADED moves to CHANGED: a NEW object stays NEW so its edits are still inserted,
        ' CHANGED stays CHANGED, and DELETED stays DELETED, so SaveToDB keeps failing.
        Select Case lObjStatus
            Case SysObjStatusConstants.SYS_OBJ_STATUS_NEW
            Case SysObjStatusConstants.SYS_OBJ_STATUS_CHANGED
            Case SysObjStatusConstants.SYS_OBJ_STATUS_LOADED
                lObjStatus = SysObjStatusConstants.SYS_OBJ_STATUS_CHANGED
            Case SysObjStatusConstants.SYS_OBJ_STATUS_DELETED
        End Select
    End Sub
End Class
