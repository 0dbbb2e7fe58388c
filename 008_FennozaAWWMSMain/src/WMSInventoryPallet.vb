' Holds one row of the WMSInventoryPallet table in memory: a pallet's recorded location and
' quantity within an inventory count, plus the checked real location, quantity and error details.
' It moves that row to and from the database through the shared G_objService. A status field
' drives persistence. The constructor and ClearData start an object as Failed with ID -1, and
' LoadFromDB marks it OK. Any business setter that really changes a value turns OK into Changed.
' SaveToDB then issues an INSERT for Failed, an UPDATE for Changed and nothing for OK. SetService
' should supply a connected service before any call that reaches the database; failures mostly
' return False with text appended to ErrorMessage.
Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysConst

Public Class WMSInventoryPallet
    Inherits CalvoBex.SysBaseCargo

    '================================================================================
    '  基础数据
    '================================================================================
    Private lObjStatus As SysObjStatusConstants = SysObjStatusConstants.Constans_ResultStatus_Failed
    ''' <summary>
    ''' Holds failure text. Nothing in this class resets it, so each failing call appends to
    ''' whatever earlier failures left here.
    ''' </summary>
    Private strErrorMsg As String = ""

    '================================================================================
    '  业务数据
    '================================================================================
    Private lInventoryPalletID As Int32
    Private lInventoryID As Int32
    Private lPalletID As Int32
    Private strPalletBarCode As String
    Private strLocationNo As String
    ''' <summary>
    ''' Declared Decimal, so fractional quantities survive the round trip. It and cPltRealQty are
    ''' written into the SQL unquoted.
    ''' </summary>
    Private lPalletRestQty As Decimal
    ''' <summary>
    ''' Both dates default to 1900-01-01 from ClearData and are written as quoted text in yyyy-MM-dd
    ''' HH:mm:ss, so an unset date is stored as that timestamp.
    ''' </summary>
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private lCheckFlag As Int32
    Private strCheckPersonNo As String
    Private dtCheckDate As Date
    ''' <summary>
    ''' Paired with strLocationNo, as cPltRealQty is paired with lPalletRestQty: the checked values
    ''' beside the recorded ones, per the property comments below.
    ''' </summary>
    Private strPltRealLoctionNo As String
    Private cPltRealQty As Decimal
    Private lPltFromType As Int32
    Private lPltErrorType As Int32
    Private strPltError As String
    Private lPltOpType As Int32

    '================================================================================
    '  构造函数
    '================================================================================
    Public Sub New()

        ' ClearData runs here so a new object starts with ID -1 and status Failed, which means its
        ' first SaveToDB inserts.
        Call SetDefaultNew()
    End Sub

    '================================================================================
    '  设置数据库连接
    '================================================================================
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        ' The service is kept only when it reports a live connection. On False, the previously
        ' held G_objService stays in place.
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function
    '================================================================================
    ' 基础数据属性:    对象状态
    '================================================================================
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal value As SysObjStatusConstants)
            ' Callers can force a status here. For example, setting Changed makes SaveToDB issue
            ' an UPDATE for the current InventoryPalletID. This assignment does not pass through
            ' ChangeObjStatus.
            If lObjStatus <> value Then
                lObjStatus = value
            End If
        End Set
    End Property
    '================================================================================
    ' 基础数据属性:    ErrorMessage  返回最后一个错误信息
    ' 只读
    '================================================================================
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    '================================================================================
    ' 业务数据属性:    盘点ID
    '================================================================================
    Public Property InventoryPalletID() As Int32
        Get
            Return lInventoryPalletID
        End Get
        Set(ByVal value As Int32)
            ' Unlike the other setters, this one does not call ChangeObjStatus. Pointing an OK
            ' object at another key leaves it OK, and SaveToDB writes nothing until some other
            ' field changes.
            lInventoryPalletID = value
        End Set
    End Property

    '================================================================================
    ' 业务数据属性:    盘点ID
    '================================================================================
    Public Property InventoryID() As Int32
        Get
            Return lInventoryID
        End Get
        Set(ByVal value As Int32)
            If lInventoryID <> value Then
                lInventoryID = value
                ' Each business setter follows this pattern: only a real change calls
                ' ChangeObjStatus. Assigning the same value to a freshly loaded object keeps it OK
                ' and avoids an UPDATE.
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '================================================================================
    ' 业务数据属性:    托盘ID
    '================================================================================
    Public Property PalletID() As Int32
        Get
            Return lPalletID
        End Get
        Set(ByVal value As Int32)
            If lPalletID <> value Then
                lPalletID = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '================================================================================
    ' 业务数据属性:    托盘二维码
    '================================================================================
    Public Property PalletBarCode() As String
        Get
            Return strPalletBarCode
        End Get
        Set(ByVal value As String)
            ' Visual Basic string comparison treats Nothing and an empty string as equal, so
            ' switching between them does not mark the object changed.
            If strPalletBarCode <> value Then
                strPalletBarCode = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '================================================================================
    ' 业务数据属性:    货位编号
    '================================================================================
    Public Property LocationNo() As String
        Get
            Return strLocationNo
        End Get
        Set(ByVal value As String)
            If strLocationNo <> value Then
                strLocationNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '================================================================================
    ' 业务数据属性:    库存qty
    '================================================================================
    Public Property PalletRestQty() As Decimal
        Get
            Return lPalletRestQty
        End Get
        Set(ByVal value As Decimal)
            ' Decimal equality ignores trailing zeros, so setting 5.00 over a stored 5 counts as
            ' no change.
            If lPalletRestQty <> value Then
                lPalletRestQty = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '================================================================================
    ' 业务数据属性:    制单时间
    '================================================================================
    Public Property MakingDate() As Date
        Get
            Return dtMakingDate
        End Get
        Set(ByVal value As Date)
            ' Dates compare down to the time part, so the same day with a different time counts as
            ' a change.
            If dtMakingDate <> value Then
                dtMakingDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '================================================================================
    ' 业务数据属性:    制单人
    '================================================================================
    Public Property MakingPersonNo() As String
        Get
            Return strMakingPersonNo
        End Get
        Set(ByVal value As String)
            If strMakingPersonNo <> value Then
                strMakingPersonNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '================================================================================
    ' 业务数据属性:    是否点库存
    '================================================================================
    Public Property CheckFlag() As Int32
        Get
            Return lCheckFlag
        End Get
        Set(ByVal value As Int32)
            If lCheckFlag <> value Then
                lCheckFlag = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '================================================================================
    ' 业务数据属性:    点库存人
    '================================================================================
    Public Property CheckPersonNo() As String
        Get
            Return strCheckPersonNo
        End Get
        Set(ByVal value As String)
            If strCheckPersonNo <> value Then
                strCheckPersonNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '================================================================================
    ' 业务数据属性:    点库存时间
    '================================================================================
    Public Property CheckDate() As Date
        Get
            Return dtCheckDate
        End Get
        Set(ByVal value As Date)
            If dtCheckDate <> value Then
                dtCheckDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '================================================================================
    ' 业务数据属性:    托盘实际货位号
    '================================================================================
    Public Property PltRealLoctionNo() As String
        Get
            Return strPltRealLoctionNo
        End Get
        Set(ByVal value As String)
            If strPltRealLoctionNo <> value Then
                strPltRealLoctionNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '================================================================================
    ' 业务数据属性:    托盘实际库存
    '================================================================================
    Public Property PltRealQty() As Decimal
        Get
            Return cPltRealQty
        End Get
        Set(ByVal value As Decimal)
            If cPltRealQty <> value Then
                cPltRealQty = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '================================================================================
    ' 业务数据属性:    来源类型
    '================================================================================
    Public Property PltFromType() As Int32
        Get
            Return lPltFromType
        End Get
        Set(ByVal value As Int32)
            If lPltFromType <> value Then
                lPltFromType = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '================================================================================
    ' 业务数据属性:    托盘盘点错误类型，1-多，2-少，3-位置错误
    '================================================================================
    Public Property PltErrorType() As Int32
        Get
            Return lPltErrorType
        End Get
        Set(ByVal value As Int32)
            If lPltErrorType <> value Then
                lPltErrorType = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '================================================================================
    ' 业务数据属性:    异常信息
    '================================================================================
    Public Property PltError() As String
        Get
            Return strPltError
        End Get
        Set(ByVal value As String)
            If strPltError <> value Then
                strPltError = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '================================================================================
    ' 业务数据属性:    人员操作类型
    '================================================================================
    Public Property PltOpType() As Int32
        Get
            Return lPltOpType
        End Get
        Set(ByVal value As Int32)
            If lPltOpType <> value Then
                lPltOpType = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '================================================================================
    ' 基础函数:    LoadFromDB
    ' 从数据库中读取对象数据
    '================================================================================
    Public Function LoadFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        ' Any runtime error below jumps to L1, which clears the object and appends the error text.
        On Error GoTo L1
        ' Key fallback: with no argument the held InventoryPalletID is used. After ClearData that
        ' is -1, so the call returns False at once without touching ErrorMessage or the data.
        If lKey < 0 Then lKey = lInventoryPalletID
        If lKey < 0 Then Return (False)

        Dim bResult As Boolean = False
        If G_objService.DB_IsConnect Then
            '   查询数据库 

            If Me.LoadDataFromDB(lKey) = True Then
                lInventoryPalletID = lKey
                bResult = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Marking OK only after a successful load is what lets later setters switch to Changed, so
        ' that SaveToDB chooses UPDATE.
        lObjStatus = SysObjStatusConstants.Constans_ResultStatus_OK
        Return (bResult)

L1:
        ' ClearData resets status to Failed and ID to -1. A SaveToDB after a failed load would
        ' therefore insert the blank defaults as a new row.
        Call Me.ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return (False)
    End Function

    '================================================================================
    ' 基础函数:    CopyFromDB
    ' 从数据库中读取对象数据到一个新对象中
    '================================================================================
    Public Function CopyFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        ' Same key fallback as LoadFromDB: with no argument and an unloaded object (-1), it
        ' returns False.
        If lKey < 0 Then lKey = lInventoryPalletID
        If lKey < 0 Then Return (False)

        ' When this object already holds that row unchanged, the ID is dropped to -1 and the
        ' status flipped to Failed so the next SaveToDB inserts a copy and takes the new row's ID.
        If lKey = lInventoryPalletID And lObjStatus = SysObjStatusConstants.Constans_ResultStatus_OK Then
            lInventoryPalletID = -1
            lObjStatus = SysObjStatusConstants.Constans_ResultStatus_Failed
            Return (True)
        End If

        ' Otherwise the row is loaded and then detached. The fields match the source row, but
        ' SaveToDB inserts a new one. For example, CopyFromDB(5) followed by SaveToDB leaves row 5
        ' untouched and sets InventoryPalletID to the new key. If the load fails, the object has
        ' already been cleared.
        If Me.LoadFromDB(lKey) Then
            lInventoryPalletID = -1
            lObjStatus = SysObjStatusConstants.Constans_ResultStatus_Failed
            Return (True)
        End If
        Return (False)
    End Function

    '================================================================================
    ' 基础函数:    SaveToDB
    ' 将对象数据保存到数据库中
    '================================================================================
    Public Function SaveToDB() As Boolean
        ' Runtime errors jump to L1 and the method returns False. The status changes only on the
        ' success paths, so a retry repeats the same kind of statement.
        On Error GoTo L1
        Dim bResult As Boolean

        If G_objService.DB_IsConnect Then
            Dim strSQL As String
            Select Case lObjStatus
                Case SysObjStatusConstants.Constans_ResultStatus_Failed
                    strSQL = GetInsertSQL()
                    ' The INSERT leaves out InventoryPalletID. The key comes back from
                    ' DB_GetInsertID and replaces -1 here. Only a value above 0 counts as success,
                    ' so 0 or a negative result is reported as an insert error and the status
                    ' stays Failed.
                    lInventoryPalletID = G_objService.DB_GetInsertID(strSQL, False)
                    If lInventoryPalletID > 0 Then
                        lObjStatus = SysObjStatusConstants.Constans_ResultStatus_OK
                        bResult = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.Constans_ResultStatus_Changed
                    ' The UPDATE is keyed on the held InventoryPalletID and rewrites all sixteen
                    ' data columns, not only the ones that changed.
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.Constans_ResultStatus_OK
                        bResult = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' Nothing has changed since the load or the last save, so no SQL runs and the call
                ' succeeds.
                Case SysObjStatusConstants.Constans_ResultStatus_OK
                    bResult = True
                ' Deleted, or any other status, is refused. ChangeObjStatus never moves an object
                ' out of Deleted, so only assigning ObjStatus, ClearData or a successful
                ' LoadFromDB makes it savable again.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        Return (bResult)

L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return (False)
    End Function

    '================================================================================
    ' 基础函数:    Delete
    ' 从数据库中删除对象数据
    '================================================================================
    Public Function Delete(Optional ByVal lKey As Int32 = -1) As Boolean
        On Error GoTo L1
        ' Same fallback as LoadFromDB. When both the argument and the held ID are negative, it
        ' fails with a prompt for a number and makes no database call.
        If lKey < 0 Then lKey = lInventoryPalletID
        If lKey < 0 Then
            Dim bReturn As Boolean = False
            strErrorMsg = "请输入编号!"
            Return (bReturn)
        End If

        Dim bResult As Boolean = False
        If G_objService.DB_IsConnect Then
            Dim strSQL As String
            ' Only the one row with this key is targeted; the key is an Int32, so it is appended
            ' as plain digits.
            strSQL = "Delete From WMSInventoryPallet Where InventoryPalletID= " & (lKey)
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysObjStatusConstants.Constans_ResultStatus_Failed
                bResult = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            bResult = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' The object is cleared even when lKey named a different row from the one held, so a
        ' successful Delete always discards this object's data and leaves it Failed with ID -1.
        Call Me.ClearData()
        Return (bResult)

L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return (False)
    End Function

    ''' <summary>
    ''' Reads one row by key straight into the fields without touching lObjStatus; callers set the
    ''' status. Numeric columns go through SB_MyVal, text through SB_MyTrim and dates through
    ''' DB_MyDate.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Int32) As Boolean
        On Error GoTo L0
        Dim bResult As Boolean
        Dim rdsTST As Recordset = Nothing
        rdsTST = G_objService.DB_ExecSelectSQL("Select * From WMSInventoryPallet Where InventoryPalletID = " & (lKey), False)
        ' No matching row: the recordset is closed, and Exit Function returns bResult, which is
        ' still False.
        If rdsTST.EOF Then
            bResult = False
            rdsTST.Close()
            Exit Function
        End If

        bResult = True
        lInventoryPalletID = G_objService.SB_MyVal(rdsTST.Fields("InventoryPalletID").Value)
        lInventoryID = G_objService.SB_MyVal(rdsTST.Fields("InventoryID").Value)
        lPalletID = G_objService.SB_MyVal(rdsTST.Fields("PalletID").Value)
        strPalletBarCode = G_objService.SB_MyTrim(rdsTST.Fields("PalletBarCode").Value)
        strLocationNo = G_objService.SB_MyTrim(rdsTST.Fields("LocationNo").Value)
        lPalletRestQty = G_objService.SB_MyVal(rdsTST.Fields("PalletRestQty").Value)
        dtMakingDate = G_objService.DB_MyDate(rdsTST.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rdsTST.Fields("MakingPersonNo").Value)
        lCheckFlag = G_objService.SB_MyVal(rdsTST.Fields("CheckFlag").Value)
        strCheckPersonNo = G_objService.SB_MyTrim(rdsTST.Fields("CheckPersonNo").Value)
        dtCheckDate = G_objService.DB_MyDate(rdsTST.Fields("CheckDate").Value)
        strPltRealLoctionNo = G_objService.SB_MyTrim(rdsTST.Fields("PltRealLoctionNo").Value)
        cPltRealQty = G_objService.SB_MyVal(rdsTST.Fields("PltRealQty").Value)
        lPltFromType = G_objService.SB_MyVal(rdsTST.Fields("PltFromType").Value)
        lPltErrorType = G_objService.SB_MyVal(rdsTST.Fields("PltErrorType").Value)
        strPltError = G_objService.SB_MyTrim(rdsTST.Fields("PltError").Value)
        lPltOpType = G_objService.SB_MyVal(rdsTST.Fields("PltOpType").Value)
        ' The recordset is closed on both the empty and the found path. The L0 handler closes it
        ' only while it is still open, since an error can occur before or after Close.
        rdsTST.Close()
        Return (bResult)

L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        If Not rdsTST Is Nothing Then
            If rdsTST.State <> ObjectStateEnum.adStateClosed Then rdsTST.Close()
        End If
        Return (False)
    End Function

    ''' <summary>
    ''' Builds an UPDATE that sets all sixteen data columns from the fields. Text is escaped through
    ''' SB_FormatSQLString and quoted, dates are quoted in yyyy-MM-dd HH:mm:ss, and numbers are
    ''' inserted bare.
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update WMSInventoryPallet Set "
        strSQL = strSQL & "InventoryID=" & (lInventoryID) & ","
        strSQL = strSQL & "PalletID=" & (lPalletID) & ","
        strSQL = strSQL & "PalletBarCode='" & G_objService.SB_FormatSQLString(strPalletBarCode) & "',"
        strSQL = strSQL & "LocationNo='" & G_objService.SB_FormatSQLString(strLocationNo) & "',"
        strSQL = strSQL & "PalletRestQty=" & (lPalletRestQty) & ","
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "CheckFlag=" & (lCheckFlag) & ","
        strSQL = strSQL & "CheckPersonNo='" & G_objService.SB_FormatSQLString(strCheckPersonNo) & "',"
        strSQL = strSQL & "CheckDate='" & Format(dtCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "PltRealLoctionNo='" & G_objService.SB_FormatSQLString(strPltRealLoctionNo) & "',"
        strSQL = strSQL & "PltRealQty=" & (cPltRealQty) & ","
        strSQL = strSQL & "PltFromType=" & (lPltFromType) & ","
        strSQL = strSQL & "PltErrorType=" & (lPltErrorType) & ","
        strSQL = strSQL & "PltError='" & G_objService.SB_FormatSQLString(strPltError) & "',"
        ' This last pair has no trailing comma before the WHERE clause. Adding a column after it
        ' means moving the comma.
        strSQL = strSQL & "PltOpType=" & (lPltOpType) & ""
        ' Example: with InventoryPalletID 7 the statement ends ",PltOpType=0 Where
        ' InventoryPalletID=7". With -1 it matches no row.
        strSQL = strSQL & " Where InventoryPalletID=" & (lInventoryPalletID)
        Return (strSQL)
    End Function

    ''' <summary>
    ''' The column list and the value list are built separately and matched only by position. Both
    ''' hold sixteen entries, so any column added, removed or reordered must be changed the same way
    ''' in both halves.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into WMSInventoryPallet ("
        strSQL = strSQL & "InventoryID,"
        strSQL = strSQL & "PalletID,"
        strSQL = strSQL & "PalletBarCode,"
        strSQL = strSQL & "LocationNo,"
        strSQL = strSQL & "PalletRestQty,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "CheckFlag,"
        strSQL = strSQL & "CheckPersonNo,"
        strSQL = strSQL & "CheckDate,"
        strSQL = strSQL & "PltRealLoctionNo,"
        strSQL = strSQL & "PltRealQty,"
        strSQL = strSQL & "PltFromType,"
        strSQL = strSQL & "PltErrorType,"
        strSQL = strSQL & "PltError,"
        strSQL = strSQL & "PltOpType"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & (lInventoryID) & ","
        strSQL = strSQL & (lPalletID) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPalletBarCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLocationNo) & "',"
        strSQL = strSQL & (lPalletRestQty) & ","
        ' Unset dates go out as 1900-01-01 00:00:00 because ClearData seeds them with that value.
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & (lCheckFlag) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPltRealLoctionNo) & "',"
        strSQL = strSQL & (cPltRealQty) & ","
        strSQL = strSQL & (lPltFromType) & ","
        strSQL = strSQL & (lPltErrorType) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPltError) & "',"
        strSQL = strSQL & (lPltOpType) & ""
        strSQL = strSQL & ")"
        Return (strSQL)
    End Function

    ''' <summary>
    ''' Resets every field to the no-row state: keys -1, numbers 0, strings empty, dates 1900-01-01
    ''' and status Failed. The key fallbacks in LoadFromDB, CopyFromDB and Delete test against these
    ''' -1 keys.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.Constans_ResultStatus_Failed
        lInventoryPalletID = -1
        lInventoryID = -1
        lPalletID = -1
        strPalletBarCode = ""
        strLocationNo = ""
        lPalletRestQty = 0
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""
        lCheckFlag = 0
        strCheckPersonNo = ""
        dtCheckDate = "1900-01-01"
        strPltRealLoctionNo = ""
        cPltRealQty = 0
        lPltFromType = 0
        lPltErrorType = 0
        strPltError = ""
        lPltOpType = 0
    End Sub

    ''' <summary>
    ''' Called only from the constructor, so a new object's defaults are exactly those of ClearData.
    ''' </summary>
    Private Sub SetDefaultNew()
        Call Me.ClearData()
    End Sub

    ''' <summary>
    ''' Only an OK object becomes Changed. Failed stays Failed, so an object that was never saved
    ''' still gets an INSERT after edits. Changed stays Changed, and Deleted stays Deleted, which
    ''' SaveToDB then refuses.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.Constans_ResultStatus_Failed
            Case SysObjStatusConstants.Constans_ResultStatus_Changed
            Case SysObjStatusConstants.Constans_ResultStatus_OK
                lObjStatus = SysObjStatusConstants.Constans_ResultStatus_Changed
            Case SysObjStatusConstants.Constans_ResultStatus_Deleted
        End Select
    End Sub


End Class
