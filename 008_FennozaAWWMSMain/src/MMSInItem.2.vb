' Maps one MMSInItem table row to an in-memory object that can be loaded, edited, copied, saved
' and deleted through G_objService, which SetService assigns only when the passed service reports
' a connection. Each tracked property setter calls ChangeObjStatus, which moves an Old object to
' Changed. SaveToDB uses that status to pick an INSERT, an UPDATE or no write. After a successful
' insert, update or delete of a row whose InMainID is positive, a fresh MMSInMain is given the
' same service and its CheckTotal is called with that parent id. CheckTotal here recomputes one
' row's out, out-package and allocated quantities from the out and pre-allocation tables and
' writes them straight back to the row.
Option Strict Off
Option Explicit On 
Imports System.Math
Imports ADODB
Imports CalvoBex
''' <summary>
''' Each instance holds at most one MMSInItem row. An lInItemID of -1 marks an object that has no
''' stored row.
''' </summary>
Public Class MMSInItem
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' New after ClearData, Old after a successful load or save, and Changed after an Old object is
    ''' edited through a tracked setter. SaveToDB reads it to choose its action.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Failure paths append to this text rather than replace it, and ClearData does not reset it,
    ''' so earlier messages stay at its start.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Primary key of the row. It stays -1 until SaveToDB stores the value returned by
    ''' DB_GetInsertID, and it is the key in the UPDATE's WHERE clause.
    ''' </summary>
    Private lInItemID As Integer
    Private lInMainID As Integer
    Private lInItemQty As Decimal
    Private cInItemPri As Decimal
    Private cInItemAmount As Decimal
    Private lInItemOutQty As Decimal
    Private cInItemAllocQty As Decimal

    Private strInItemCargoNo As String
    Private strInItemNote As String
    Private lHBillID As Integer
    Private lOrderBillID As Integer
    Private lInPackageQty As Decimal
    ''' <summary>
    ''' Stored as Integer while the InQtyPerPackage property is Decimal. A fractional value is
    ''' converted when stored, for example 2.5 becomes 2 under Visual Basic's round-half-to-even
    ''' rule.
    ''' </summary>
    Private lInQtyPerPackage As Integer
    Private strInItemColor As String
    Private lOutPreItemID As Integer
    Private lInItemOutPkgQty As Decimal
    Private lFromInItemID As Integer
    Private strInItemPkgPackge As String
    Private strInItemPackge As String


    ''' <summary>
    ''' A new object starts through ClearData, so it is New, its ids are -1 and its quantities are
    ''' 0. A first SaveToDB therefore inserts.
    ''' </summary>
    Sub New()
        SetDefaultNew()
    End Sub
    ''' <summary>
    ''' When the service is not connected, nothing is assigned and False is returned, so any
    ''' previously held service stays in use.
    ''' </summary>
    Function SetService(ByVal objSvc As SysServer) As Boolean

        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True

        Else
            SetService = False
        End If
    End Function

    ''' <summary>
    ''' The setter assigns the status directly and does not call ChangeObjStatus. A caller can force
    ''' any state this way, for example Old so that SaveToDB writes nothing.
    ''' </summary>
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property
    ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property
    ''' <summary>
    ''' This setter does not call ChangeObjStatus, so changing the key alone never causes an update.
    ''' A later UPDATE targets whichever key is set here.
    ''' </summary>
    Public Property InItemID() As Integer
        Get
            InItemID = lInItemID
        End Get
        Set(ByVal Value As Integer)
            lInItemID = Value
        End Set
    End Property
    Public Property InMainID() As Integer
        Get
            InMainID = lInMainID
        End Get
        Set(ByVal Value As Integer)
            ' All tracked setters follow this pattern. Only a real change of value calls
            ' ChangeObjStatus, so assigning the current value leaves an Old object Old.
            If lInMainID <> Value Then
                lInMainID = Value
                ChangeObjStatus()
            End If

        End Set
    End Property
    Public Property InItemQty() As Decimal
        Get
            InItemQty = lInItemQty
        End Get
        Set(ByVal Value As Decimal)
            If lInItemQty <> Value Then
                lInItemQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemPri() As Decimal
        Get
            InItemPri = cInItemPri
        End Get
        Set(ByVal Value As Decimal)
            If cInItemPri <> Value Then
                cInItemPri = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemAmount() As Decimal
        Get
            InItemAmount = cInItemAmount
        End Get
        Set(ByVal Value As Decimal)
            If cInItemAmount <> Value Then
                cInItemAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemOutQty() As Decimal
        Get
            InItemOutQty = lInItemOutQty
        End Get
        Set(ByVal Value As Decimal)
            If lInItemOutQty <> Value Then
                lInItemOutQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemCargoNo() As String
        Get
            InItemCargoNo = strInItemCargoNo
        End Get
        Set(ByVal Value As String)
            ' Visual Basic string comparison treats Nothing and "" as equal, so assigning Nothing
            ' to an empty field does not mark the object changed.
            If strInItemCargoNo <> Value Then
                strInItemCargoNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemNote() As String
        Get
            InItemNote = strInItemNote
        End Get
        Set(ByVal Value As String)
            If strInItemNote <> Value Then
                strInItemNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HBillID() As Integer
        Get
            HBillID = lHBillID
        End Get
        Set(ByVal Value As Integer)
            If lHBillID <> Value Then
                lHBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OrderBillID() As Integer
        Get
            OrderBillID = lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            If lOrderBillID <> Value Then
                lOrderBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPackageQty() As Decimal
        Get
            InPackageQty = lInPackageQty
        End Get
        Set(ByVal Value As Decimal)
            If lInPackageQty <> Value Then
                lInPackageQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' The Decimal value is compared with the Integer field before storing. A value such as 2.4
    ''' differs from a stored 2, so it marks the object changed even though the stored value stays
    ''' 2.
    ''' </summary>
    Public Property InQtyPerPackage() As Decimal
        Get
            InQtyPerPackage = lInQtyPerPackage
        End Get
        Set(ByVal Value As Decimal)
            If lInQtyPerPackage <> Value Then
                lInQtyPerPackage = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemColor() As String
        Get
            InItemColor = strInItemColor
        End Get
        Set(ByVal Value As String)
            If strInItemColor <> Value Then
                strInItemColor = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutPreItemID() As Integer
        Get
            OutPreItemID = lOutPreItemID
        End Get
        Set(ByVal Value As Integer)
            If lOutPreItemID <> Value Then
                lOutPreItemID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemOutPkgQty() As Decimal
        Get
            InItemOutPkgQty = lInItemOutPkgQty
        End Get
        Set(ByVal Value As Decimal)
            If lInItemOutPkgQty <> Value Then
                lInItemOutPkgQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FromInItemID() As Integer
        Get
            FromInItemID = lFromInItemID
        End Get
        Set(ByVal Value As Integer)
            If lFromInItemID <> Value Then
                lFromInItemID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemPkgPackge() As String
        Get
            InItemPkgPackge = strInItemPkgPackge
        End Get
        Set(ByVal Value As String)
            If strInItemPkgPackge <> Value Then
                strInItemPkgPackge = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemPackge() As String
        Get
            InItemPackge = strInItemPackge
        End Get
        Set(ByVal Value As String)
            If strInItemPackge <> Value Then
                strInItemPackge = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemAllocQty() As Decimal
        Get
            InItemAllocQty = cInItemAllocQty
        End Get
        Set(ByVal Value As Decimal)
            If cInItemAllocQty <> Value Then
                cInItemAllocQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' A missing or negative key falls back to the object's current lInItemID. Success leaves the
    ''' object Old with that key. Failure leaves it cleared by ClearData.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        Dim bResult As Boolean
        On Error GoTo ErrHandle

        If lKey < 0 Then
            lKey = lInItemID
        End If
        ' A key that is still negative, such as the -1 of a new object, returns False without
        ' setting any message.
        If lKey < 0 Then
            Exit Function
        End If

        bResult = False

        If G_objService.DB_IsConnect() Then

            ' A missing row or a read error jumps to the handler. ClearData there wipes any fields
            ' LoadDataFromDB had already filled, so no half-loaded row remains.
            If Not LoadDataFromDB(lKey) Then GoTo ErrHandle
            ' LoadDataFromDB does not read the InItemID column, so the key is recorded here after
            ' the read succeeds.
            lInItemID = lKey
            bResult = True

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrHandle
        End If

        ' Marking the object Old lets later setter calls switch it to Changed, which turns the
        ' next SaveToDB into an UPDATE.
        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusOld
        LoadFromDB = bResult
        Exit Function
ErrHandle:
        ClearData(False)
        ' ErrorToString with no argument gives the current runtime error's description. That text
        ' is appended after any message set on the way to this handler.
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False

    End Function


    ''' <summary>
    ''' Makes this object an unsaved duplicate of a stored row, so the next SaveToDB inserts a new
    ''' row with the same values.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then
            lKey = lInItemID
        End If
        If lKey < 0 Then
            CopyFromDB = False
        Else
            ' This object already holds that row, so it is turned into an unsaved copy without
            ' reloading it. In this branch lInItemID is -1 until SaveToDB sets the new key.
            If lKey = lInItemID And lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusOld Then
                lInItemID = -1
                lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
                CopyFromDB = True
            Else '装载数据
                ' This branch covers any key other than the one already held as Old. The row is
                ' loaded into this object, replacing its fields, and then its key is dropped.
                If LoadFromDB(lKey) Then
                    lInItemID = -1
                    lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
                    CopyFromDB = True
                Else
                    CopyFromDB = False
                End If
            End If
        End If
    End Function

    '保存数据
    Public Function SaveToDB() As Boolean
        ' Connection, then object status, decide the action. New runs DataCheckInsert and an
        ' INSERT, Changed runs DataCheckUpdate and an UPDATE, and Old returns True at once.
        Dim strSqlCmd As String
        On Error GoTo ErrHandle

        If G_objService.DB_IsConnect() Then

            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.SysObjStatusNew
                    ' A failed check exits with the default False and leaves the status unchanged,
                    ' so the same save can be retried after correcting the data.
                    If Not DataCheckInsert() Then Exit Function
                    strSqlCmd = GetInsertSQL()
                    ' The new key is taken as the result. Any value of 0 or less counts as a
                    ' failed insert.
                    lInItemID = G_objService.DB_GetInsertID(strSqlCmd, False)
                    If lInItemID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusOld
                        SaveToDB = True
                        ' Parent totals are rechecked only when the row is linked to a parent,
                        ' meaning lInMainID is positive. The -1 set by ClearData skips it.
                        If lInMainID > 0 Then
                            Dim objMMSInMain As MMSInMain
                            objMMSInMain = New MMSInMain
                            objMMSInMain.SetService(G_objService)
                            objMMSInMain.CheckTotal(lInMainID)
                        End If
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrHandle
                    End If

                Case SysConst.SysObjStatusConstants.SysObjStatusChanged
                    ' DataCheckUpdate rejects a row whose in quantity is below its out quantity.
                    ' The object then stays Changed and strErrorMsg holds the reason.
                    If Not DataCheckUpdate() Then Exit Function
                    strSqlCmd = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSqlCmd, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusOld
                        SaveToDB = True
                        If lInMainID > 0 Then
                            Dim objMMSInMain As MMSInMain
                            objMMSInMain = New MMSInMain
                            objMMSInMain.SetService(G_objService)
                            objMMSInMain.CheckTotal(lInMainID)
                        End If

                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrHandle '更新数据错误
                    End If

                ' Old means no edit since the last load or save, so nothing is written and success
                ' is reported.
                Case SysConst.SysObjStatusConstants.SysObjStatusOld
                    SaveToDB = True
                ' Any other status, including WasDeleted, is treated as an error.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrHandle
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrHandle
        End If
    Exit Function

ErrHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False

    End Function

    ''' <summary>
    ''' Deletes by the given key, or by this object's own key when none is given. On success it
    ''' clears this object, and afterwards it has the parent's totals rechecked.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSqlCmd As String
        Dim bResult As Boolean
        On Error GoTo ErrHandle
        Dim objInItem As MMSInItem

        If lKey < 0 Then
            lKey = lInItemID
        End If
        If lKey < 0 Then
            strErrorMsg = "请输入编号!"
            Delete = False
            Exit Function
        End If

        bResult = False

        If G_objService.DB_IsConnect() Then

            ' A separate object reads the row before it is deleted, to learn its InMainID. The
            ' load result is not checked. If the load fails, InMainID is -1 after ClearData and no
            ' parent recheck happens.
            objInItem = New MMSInItem
            objInItem.SetService(G_objService)
            objInItem.LoadFromDB(lKey) '先读出所有数据

            ' The row is removed directly. DataCheckDelete is not called on this path, so out
            ' quantities and derived rows do not block the delete.
            strSqlCmd = "Delete From MMSInItem Where InItemID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSqlCmd, False) Then
                lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
                bResult = True

                If objInItem.InMainID > 0 Then
                    Dim objInMain As MMSInMain
                    objInMain = New MMSInMain
                    objInMain.SetService(G_objService)
                    objInMain.CheckTotal(objInItem.InMainID)
                End If
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrHandle
            End If
            bResult = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrHandle
        End If
        ' This instance is reset even when another key was deleted, so after the call its id is -1
        ' and all its fields hold defaults.
        ClearData(False)
        Delete = bResult
        Exit Function

ErrHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    '**********************************************************************************************
    '*过程名称:LoadDataFromDB
    '*完成日期:2004.02.02
    '*功    能:从数据库装载数据
    '*输入参数: ByVal lKey
    '*返 回 值:bResult
    '*全局变量:
    '*调用模块:
    '**********************************************************************************************
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        ' Fills every field except the key from one row. Numbers pass through SB_MyVal and text
        ' through SB_MyTrim. When no row matches, False is returned and the fields are left
        ' untouched.
        Dim resSet As Recordset
        On Error GoTo ErrHandle
        resSet = G_objService.DB_ExecSelectSQL("Select * From MMSInItem Where InItemID = " & lKey, False)
        With resSet
            If .EOF Then
                LoadDataFromDB = False
                resSet.Close()
                Exit Function
            End If
            LoadDataFromDB = True
            lInMainID = G_objService.SB_MyVal(.Fields("InMainID").Value)
            lInItemQty = G_objService.SB_MyVal(.Fields("InItemQty").Value)
            cInItemPri = G_objService.SB_MyVal(.Fields("InItemPri").Value)
            cInItemAmount = G_objService.SB_MyVal(.Fields("InItemAmount").Value)
            lInItemOutQty = G_objService.SB_MyVal(.Fields("InItemOutQty").Value)
            strInItemCargoNo = G_objService.SB_MyTrim(.Fields("InItemCargoNo").Value)
            strInItemNote = G_objService.SB_MyTrim(.Fields("InItemNote").Value)
            lHBillID = G_objService.SB_MyVal(.Fields("HBillID").Value)
            lOrderBillID = G_objService.SB_MyVal(.Fields("OrderBillID").Value)
            lInPackageQty = G_objService.SB_MyVal(.Fields("InPackageQty").Value)
            lInQtyPerPackage = G_objService.SB_MyVal(.Fields("InQtyPerPackage").Value)
            strInItemColor = G_objService.SB_MyTrim(.Fields("InItemColor").Value)
            lOutPreItemID = G_objService.SB_MyVal(.Fields("OutPreItemID").Value)
            lInItemOutPkgQty = G_objService.SB_MyVal(.Fields("InItemOutPkgQty").Value)
            lFromInItemID = G_objService.SB_MyVal(.Fields("FromInItemID").Value)
            strInItemPkgPackge = G_objService.SB_MyTrim(.Fields("InItemPkgPackge").Value)
            strInItemPackge = G_objService.SB_MyTrim(.Fields("InItemPackge").Value)
            cInItemAllocQty = G_objService.SB_MyVal(.Fields("InItemAllocQty").Value)
        End With
        resSet.Close()
        Exit Function
ErrHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The recordset may be Nothing if the select itself failed, so it is closed only when it
        ' exists and is still open.
        If Not resSet Is Nothing AndAlso resSet.State = ADODB.ObjectStateEnum.adStateOpen Then resSet.Close()
        LoadDataFromDB = False
    End Function

    '******************************************************************************************
    '*过程名称:GetUpdateSQL
    '*完成日期:2004.02.02
    '*功能说明:修改数据
    '*输入参数:无
    '*输出参数:无
    '*返 回 值:String
    '*全局变量:无
    '*调用模块:SaveToDB
    '******************************************************************************************
    Private Function GetUpdateSQL() As String
        ' Writes every column, not only the ones that changed. Numbers are concatenated as text,
        ' and strings go through SB_FormatSQLString inside single quotes.
        Dim strSql As String
        strSql = "Update MMSInItem Set "
        strSql = strSql & "InMainID=" & lInMainID & ","
        strSql = strSql & "InItemQty=" & lInItemQty & ","
        strSql = strSql & "InItemPri=" & cInItemPri & ","
        strSql = strSql & "InItemAmount=" & cInItemAmount & ","
        strSql = strSql & "InItemOutQty=" & lInItemOutQty & ","
        strSql = strSql & "InItemAllocQty=" & cInItemAllocQty & ","
        strSql = strSql & "InItemCargoNo='" & G_objService.SB_FormatSQLString(strInItemCargoNo) & "',"
        strSql = strSql & "InItemNote='" & G_objService.SB_FormatSQLString(strInItemNote) & "',"
        strSql = strSql & "HBillID=" & lHBillID & ","
        strSql = strSql & "OrderBillID=" & lOrderBillID & ","
        strSql = strSql & "InPackageQty=" & lInPackageQty & ","
        strSql = strSql & "InQtyPerPackage=" & lInQtyPerPackage & ","
        strSql = strSql & "InItemColor='" & G_objService.SB_FormatSQLString(strInItemColor) & "',"
        strSql = strSql & "OutPreItemID=" & lOutPreItemID & ","
        strSql = strSql & "InItemOutPkgQty=" & lInItemOutPkgQty & ","
        strSql = strSql & "FromInItemID=" & lFromInItemID & ","
        strSql = strSql & "InItemPkgPackge='" & G_objService.SB_FormatSQLString(strInItemPkgPackge) & "',"
        strSql = strSql & "InItemPackge='" & G_objService.SB_FormatSQLString(strInItemPackge) & "'"
        ' The row is chosen by lInItemID. If the InItemID setter moved that value, a different row
        ' is overwritten.
        strSql = strSql & " Where InItemID=" & lInItemID
        GetUpdateSQL = strSql
    End Function

    '********************************************************************************************
    '*过程名称:GetInsertSQL
    '*完成日期:2004.02.02
    '*输入参数:
    '*输出参数:
    '*返 回 值:strSql
    '*全局变量:
    '*调用模块:
    '*修改日期:
    '********************************************************************************************
    Private Function GetInsertSQL() As String
        ' The column list and the value list must stay in the same order. For example,
        ' InItemAllocQty is fifth in both. InItemID is left out, and its value comes back from
        ' DB_GetInsertID.
        Dim strSql As String
        strSql = "Insert Into MMSInItem ("

        strSql = strSql & "InMainID,"
        strSql = strSql & "InItemQty,"
        strSql = strSql & "InItemPri,"
        strSql = strSql & "InItemAmount,"
        strSql = strSql & "InItemAllocQty,"
        strSql = strSql & "InItemOutQty,"
        strSql = strSql & "InItemCargoNo,"
        strSql = strSql & "InItemNote,"
        strSql = strSql & "HBillID,"
        strSql = strSql & "OrderBillID,"
        strSql = strSql & "InPackageQty,"
        strSql = strSql & "InQtyPerPackage,"
        strSql = strSql & "InItemColor,"
        strSql = strSql & "OutPreItemID,"
        strSql = strSql & "InItemOutPkgQty,"
        strSql = strSql & "FromInItemID,"
        strSql = strSql & "InItemPkgPackge,"
        strSql = strSql & "InItemPackge"

        strSql = strSql & ") Values("
        strSql = strSql & lInMainID & ","
        strSql = strSql & lInItemQty & ","
        strSql = strSql & cInItemPri & ","
        strSql = strSql & cInItemAmount & ","
        strSql = strSql & cInItemAllocQty & ","
        strSql = strSql & lInItemOutQty & ","
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strInItemCargoNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strInItemNote) & "',"
        strSql = strSql & lHBillID & ","
        strSql = strSql & lOrderBillID & ","
        strSql = strSql & lInPackageQty & ","
        strSql = strSql & lInQtyPerPackage & ","
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strInItemColor) & "',"
        strSql = strSql & lOutPreItemID & ","
        strSql = strSql & lInItemOutPkgQty & ","
        strSql = strSql & lFromInItemID & ","
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strInItemPkgPackge) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strInItemPackge) & "'"

        strSql = strSql & ")"

        GetInsertSQL = strSql
    End Function

    ''' <summary>
    ''' Restores the New defaults: ids -1, quantities 0 and strings empty. strErrorMsg is kept, and
    ''' the bCopy argument is not read.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
        lInItemID = -1
        lInMainID = -1
        lInItemQty = 0
        cInItemPri = 0
        cInItemAmount = 0
        cInItemAllocQty = 0
        lInItemOutQty = 0
        strInItemCargoNo = ""
        strInItemNote = ""
        lHBillID = -1
        lOrderBillID = -1
        lInPackageQty = 0
        lInQtyPerPackage = 0
        strInItemColor = ""
        lOutPreItemID = -1
        lInItemOutPkgQty = 0
        lFromInItemID = -1
        strInItemPkgPackge = ""
        strInItemPackge = ""
    End Sub



    Private Sub SetDefaultNew()
        ClearData(False)
    End Sub
    ''' <summary>
    ''' Only Old becomes Changed. A New object stays New, so edits made before its first save still
    ''' lead to an INSERT, and Changed and WasDeleted are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.SysObjStatusNew
            Case SysConst.SysObjStatusConstants.SysObjStatusChanged
            Case SysConst.SysObjStatusConstants.SysObjStatusOld
                lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusChanged
            Case SysConst.SysObjStatusConstants.SysObjStatusWasDeleted
        End Select
    End Sub

    Private Function DataCheckInsert() As Boolean
        DataCheckInsert = True
    End Function
    ''' <summary>
    ''' Allows an in quantity equal to or above the out quantity. For example, in 5 and out 5 gives
    ''' 0 and passes, while in 5 and out 7 gives -2 and fails.
    ''' </summary>
    Private Function DataCheckUpdate() As Boolean
        '出库数不能大于入库数
        If lInItemQty - lInItemOutQty < 0 Then
            strErrorMsg = "进库的件数(" & lInItemQty.ToString & ")不能小于已出库的件数(" & lInItemOutQty.ToString & ")!"
            DataCheckUpdate = False
            Exit Function
        End If
        DataCheckUpdate = True
    End Function

    ''' <summary>
    ''' Rejects keys of 0 or below. When this object is not already that row held as Old, it loads
    ''' the row into itself, which replaces its current fields.
    ''' </summary>
    Private Function DataCheckDelete(ByVal lKey As Integer) As Boolean

        If lKey <= 0 Then
            strErrorMsg = "InItemID错误!"
            DataCheckDelete = False
            Exit Function
        End If

        If lObjStatus <> SysConst.SysObjStatusConstants.SysObjStatusOld Or lKey <> lInItemID Then
            If Not LoadFromDB(lKey) Then
                strErrorMsg = "lInItemID装载数据错误!"
                DataCheckDelete = False
                Exit Function
            End If
        End If

        '检查对象是否已经出库
        If lInItemOutQty > 0 Then
            ' Any recorded out quantity above 0 blocks deletion. For example, an out quantity of 3
            ' sets the message and returns False.
            strErrorMsg = "此入库信息已有" & lInItemOutQty.ToString & "出库,不能删除!"
            DataCheckDelete = False
            Exit Function
        End If

        '检查对象是否已生成出库配货
        Dim rsTemp As ADODB.Recordset
        ' Any row whose FromInItemID points at this key also blocks deletion.
        rsTemp = G_objService.DB_ExecSelectSQL("Select InItemID from MMSInItem Where FromInItemID=" & lKey.ToString, False)
        If Not rsTemp.EOF Then
            strErrorMsg = "此入库信息已有部分货物对应出库配货出库,不能删除!"
            DataCheckDelete = False
            rsTemp.Close()
            Exit Function
        End If

        rsTemp.Close()
        DataCheckDelete = True
    End Function


    '搜索所有相关出库的货物件数,累加后与入库信息中的总件数进行比较,有误差则进行修正
    Public Sub CheckTotal(ByVal lKeyID As Integer)
        Dim objInItem As MMSInItem
        objInItem = New MMSInItem
        objInItem.SetService(G_objService)
        If objInItem.LoadFromDB(lKeyID) Then
            Dim cInOutQty As Decimal '实际已出库的件数
            Dim cInOutPkgQty As Decimal '据此推算出的出库包数

            Dim cInAllocateQty As Decimal '已配货的件数

            Dim rsCalcQty As ADODB.Recordset
            Dim strCmd As String

            'cInOutQty = 已出件数
            '实际出库件数
            cInOutQty = 0
            cInOutPkgQty = 0
            ' Only out items whose OutMainID matches an MMSOutMain row are counted, because of the
            ' join. The sums are grouped by package size, and every row returned adds its quantity
            ' and its package count.
            strCmd = "Select SUM(OutItemQty) AS RealOutQty,MMSOutItem.OutQtyPerPackage" _
                & " From MMSOutItem,MMSOutMain Where MMSOutItem.OutMainID=MMSOutMain.OutMainID" _
                & " And MMSOutItem.InItemID= " & lKeyID & " group by OutQtyPerPackage"
            rsCalcQty = G_objService.DB_ExecSelectSQL(strCmd, False)
            Do While Not rsCalcQty.EOF
                ' Groups are summed. For example, groups of 10 pieces and 3 pieces give an out
                ' quantity of 13 whatever their package sizes.
                cInOutQty = cInOutQty + G_objService.SB_MyVal(rsCalcQty.Fields("RealOutQty").Value)
                ' Each group's package size is written into this instance's own lInQtyPerPackage,
                ' not into objInItem, and ChangeObjStatus is bypassed. After the loop it holds the
                ' last group's size. A size of 0 is replaced by 1 so SubCvtPcsToPkg never receives
                ' zero.
                lInQtyPerPackage = G_objService.SB_MyVal(rsCalcQty.Fields("OutQtyPerPackage").Value)
                If lInQtyPerPackage = 0 Then
                    lInQtyPerPackage = 1
                End If
                cInOutPkgQty = cInOutPkgQty + SubCvtPcsToPkg(G_objService, G_objService.SB_MyVal(rsCalcQty.Fields("RealOutQty").Value), lInQtyPerPackage, lKeyID) '得到已出包数(based入库信息)
                rsCalcQty.MoveNext()
            Loop

            '实际配货件数
            cInAllocateQty = 0
            ' Allocated pieces are counted only through detail rows whose pre-item and pre-main
            ' rows exist. An aggregate without GROUP BY returns one row even when nothing matches,
            ' and its NULL value is then passed to SB_MyVal.
            strCmd = "Select SUM(PreItemDtlQty) AS AllocateQty" _
                & " From MMSOutPreItemDtl,MMSOutPreItem,MMSOutPreMain"
            strCmd = strCmd & " Where MMSOutPreItemDtl.OutPreItemID=MMSOutPreItem.OutPreItemID"
            strCmd = strCmd & " And MMSOutPreItem.OutPreMainID=MMSOutPreMain.OutPreMainID"
            strCmd = strCmd & " And (MMSOutPreItemDtl.InItemID=" & lKeyID & ")"
            rsCalcQty = G_objService.DB_ExecSelectSQL(strCmd, False)
            If Not rsCalcQty.EOF Then
                '获取配货件数
                cInAllocateQty = G_objService.SB_MyVal(rsCalcQty.Fields("AllocateQty").Value)
            End If

            '数据提交入入库信息,返回
            lInItemOutQty = cInOutQty
            ' The three derived quantities go straight to the table, not through SaveToDB. So
            ' DataCheckUpdate does not run, no MMSInMain recheck follows, and the update's result
            ' is not checked.
            strCmd = "Update MMSInItem Set InItemOutQty=" & cInOutQty & _
                    ",InItemOutPkgQty=" & cInOutPkgQty & _
                    ",InItemAllocQty=" & cInAllocateQty & _
                    " Where InItemID=" & lKeyID
            G_objService.DB_ExecUpdateSQL(strCmd, False)


            '出库数大于入库数错误
            If objInItem.InItemQty() < cInOutQty Then
                ' An out quantity above the loaded in quantity is only logged as a debug message.
                ' The totals above are already written by this point.
                G_objService.Sys_WriteDebug("严重错误", "MMSInItem.CheckTotal方法 InItemID=" & lKeyID & " 数量出现负数！")
            End If

        End If
    End Sub

End Class
