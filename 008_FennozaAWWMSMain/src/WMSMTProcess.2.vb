' Keeps one row of the WMSMTProcess table as an editable object and moves it to and from the
' database through the shared G_objService connection. Property setters call ChangeObjStatus, and
' lObjStatus then decides whether SaveToDB inserts (via GetInsertSQL), updates (via GetUpdateSQL)
' or writes nothing. LoadFromDB fills the fields through LoadDataFromDB, CopyFromDB turns a stored
' row into an unsaved copy, and Delete removes the row and its WMSMTPrcDetail rows once
' SubCheckDelete finds no WMSInPreItem rows for that id. G_objService must be set, for example by
' SetService, before any database method runs. Failures return False and leave text in
' ErrorMessage.
Imports Fennoza.CalvoBex
Imports ADODB
Public Class WMSMTProcess
    Inherits SysBaseCargo

    ''' <summary>
    ''' Tracks how the fields relate to the database row: sosNothing means not stored yet,
    ''' sosFromDatabase means they match the row, and sosHasChanged means they were edited after a
    ''' load or save.
    ''' </summary>
    Private lObjStatus As Fennoza.CalvoBex.SysConst.SysObjStatusConstants = Fennoza.CalvoBex.SysConst.SysObjStatusConstants.sosNothing
    ''' <summary>
    ''' Error text builds up across calls, because no method here resets it; several handlers append
    ''' to it instead of replacing it.
    ''' </summary>
    Private strErrorMsg As String = ""

    Public Sub New()
        MyBase.New()
        ' ClearData runs through SetDefaultNew, so a new object starts with id -1, status
        ' sosNothing, ValidFlag 1 and CargoQty 1.
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' The service is stored only if it reports a live connection; otherwise the previous
    ''' G_objService is kept and False is returned.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function
    '////////////////////////////////////////////////////////////////////
    '// 是否编辑过（仅仅是相对数据库）
    Public Property ObjStatus() As Fennoza.CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As Fennoza.CalvoBex.SysConst.SysObjStatusConstants)
            ' Assigning this directly skips ChangeObjStatus, so a caller can force a state, such
            ' as sosHasChanged, that makes SaveToDB run an update.
            If (lObjStatus <> Value) Then
                lObjStatus = Value
            End If
        End Set
    End Property
    '====================================================================
    '== 最后一次错误信息
    '====================================================================
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    '////////////////////////////////////////////////////////////////////
    '// 类的自己的属性
    Private lWMSProcessID As Integer
    ''' <summary>
    ''' The setter does not call ChangeObjStatus, so assigning an id never changes the status;
    ''' LoadFromDB, CopyFromDB and Delete fall back to this id when called without a key.
    ''' </summary>
    Public Property WMSProcessID() As Integer
        Get
            WMSProcessID = lWMSProcessID
        End Get
        Set(ByVal Value As Integer)
            lWMSProcessID = Value
        End Set
    End Property

    Private strBomCode As String
    Public Property BomCode() As String
        Get
            BomCode = strBomCode
        End Get
        Set(ByVal Value As String)
            ' ChangeObjStatus runs only when the value really differs, so assigning the same text
            ' again leaves a loaded object in sosFromDatabase and SaveToDB writes nothing.
            If (strBomCode <> Value) Then
                strBomCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Private strRemberCode As String
    Public Property RemberCode() As String
        Get
            RemberCode = strRemberCode
        End Get
        Set(ByVal Value As String)
            If (strRemberCode <> Value) Then
                strRemberCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Private strBomNameC As String
    Public Property BomNameC() As String
        Get
            BomNameC = strBomNameC
        End Get
        Set(ByVal Value As String)
            If (strBomNameC <> Value) Then
                strBomNameC = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Private strBomNameE As String
    Public Property BomNameE() As String
        Get
            BomNameE = strBomNameE
        End Get
        Set(ByVal Value As String)
            If (strBomNameE <> Value) Then
                strBomNameE = Value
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
            If (lValidFlag <> Value) Then
                lValidFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Private lProcessType As Integer
    Public Property ProcessType() As Integer
        Get
            ProcessType = lProcessType
        End Get
        Set(ByVal Value As Integer)
            If (lProcessType <> Value) Then
                lProcessType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Private strProcessNote As String
    Public Property ProcessNote() As String
        Get
            ProcessNote = strProcessNote
        End Get
        Set(ByVal Value As String)
            If (strProcessNote <> Value) Then
                strProcessNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Private dtMakingDate As Date
    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            ' Dates are compared by value, so assigning the same date and time does not mark the
            ' object as changed.
            If (dtMakingDate <> Value) Then
                dtMakingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Private strMakingPersonNo As String
    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If (strMakingPersonNo <> Value) Then
                strMakingPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Private strCargoNo As String
    Public Property CargoNo() As String
        Get
            CargoNo = strCargoNo
        End Get
        Set(ByVal Value As String)
            If (strCargoNo <> Value) Then
                strCargoNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Although its prefix matches the integer fields, this holds a String, and both SQL builders
    ''' write it as quoted text.
    ''' </summary>
    Private lPackageID As String
    Public Property PackageID() As String
        Get
            PackageID = lPackageID
        End Get
        Set(ByVal Value As String)
            If (lPackageID <> Value) Then
                lPackageID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' SaveToDB replaces any value of zero or less with 1 before it writes the row.
    ''' </summary>
    Private cCargoQty As Decimal
    Public Property CargoQty() As Decimal
        Get
            CargoQty = cCargoQty
        End Get
        Set(ByVal Value As Decimal)
            If (cCargoQty <> Value) Then
                cCargoQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Private strPackageNo As String
    Public Property PackageNo() As String
        Get
            PackageNo = strPackageNo
        End Get
        Set(ByVal Value As String)
            If (strPackageNo <> Value) Then
                strPackageNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Private strCustomerNo As String
    Public Property CustomerNo() As String
        Get
            CustomerNo = strCustomerNo
        End Get
        Set(ByVal Value As String)
            If (strCustomerNo <> Value) Then
                strCustomerNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Private strWareHouseNo As String
    Public Property WareHouseNo() As String
        Get
            WareHouseNo = strWareHouseNo
        End Get
        Set(ByVal Value As String)
            If (strWareHouseNo <> Value) Then
                strWareHouseNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '////////////////////////////////////////////////////////////////////
    '// 函数：载入
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Any runtime error jumps to L1, which clears every field and appends the error text, so a
        ' failed load never leaves old data behind.
        On Error GoTo L1
        Dim bResult As Boolean
        '

        If lKey < 0 Then lKey = lWMSProcessID
        ' A negative argument falls back to the current id; if that is also negative (-1 after
        ' ClearData), the method returns False without changing the fields or the error text.
        If lKey < 0 Then Return False

        LoadFromDB = False
        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB returns False when no row has this key, and the jump to L1 then
            ' resets the object to blank, unsaved values.
            bResult = LoadDataFromDB(lKey)
            If Not bResult Then GoTo L1
            ' The id is taken only after the fields have loaded, so a failure does not leave the
            ' object pointing at a key it could not read.
            lWMSProcessID = lKey
            LoadFromDB = True
        Else '2003-4-30
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' This line is reached only on success; the status set here lets later setter calls mark
        ' the object as sosHasChanged.
        lObjStatus = Fennoza.CalvoBex.SysConst.SysObjStatusConstants.sosFromDatabase
        Exit Function
L1:
        ' ClearData also resets the status to sosNothing and the id to -1, so a following SaveToDB
        ' would insert.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
    End Function
    '////////////////////////////////////////////////////////////////////
    '// 函数：拷贝
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lWMSProcessID
        If lKey < 0 Then
            CopyFromDB = False
            Exit Function
        ElseIf lKey = lWMSProcessID And lObjStatus = SysConst.SysObjStatusConstants.sosFromDatabase Then
            lWMSProcessID = -1
            lObjStatus = SysConst.SysObjStatusConstants.sosNothing
            CopyFromDB = True
            Exit Function
        ElseIf Me.LoadFromDB(lKey) Then
            lWMSProcessID = -1
            lObjStatus = SysConst.SysObjStatusConstants.sosNothing
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function

    '////////////////////////////////////////////////////////////////////
    '// 函数：保存
    Public Function SaveToDB() As Boolean
        ' Error paths jump to L2, which appends the runtime error text and leaves the result at
        ' its default of False.
        On Error GoTo L2
        Dim strSQL As String
        Dim bResult As Boolean
        '
        If cCargoQty <= 0 Then cCargoQty = 1
        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case Fennoza.CalvoBex.SysConst.SysObjStatusConstants.sosNothing
                    ' A new object is checked against every row; an empty BomCode skips the check
                    ' in SubCheckUnique.
                    bResult = SubCheckUnique(strBomCode, "")
                    If Not bResult Then
                        strErrorMsg = "BOM编号不能重复!"
                        ' This returns before L2, so the message replaces any earlier text instead
                        ' of being appended to it.
                        Return False
                    End If
                    strSQL = GetInsertSQL()
                    ' A positive result is taken as the new row's id, which lets later updates and
                    ' deletes address that row.
                    lWMSProcessID = G_objService.DB_GetInsertID(strSQL, False)
                    If lWMSProcessID > 0 Then
                        lObjStatus = Fennoza.CalvoBex.SysConst.SysObjStatusConstants.sosFromDatabase
                        SaveToDB = True
                        Exit Function
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L2
                    End If
                Case Fennoza.CalvoBex.SysConst.SysObjStatusConstants.sosHasChanged
                    ' The extra condition leaves this object's own row out of the search, so
                    ' saving an edited row that keeps its code is not seen as a duplicate; for id
                    ' 12 it adds WMSProcessID!=12.
                    bResult = SubCheckUnique(strBomCode, " And WMSProcessID!=" & lWMSProcessID)
                    If Not bResult Then
                        strErrorMsg = "BOM编号不能重复!"
                        Return False
                    End If
                    strSQL = GetUpdateSQL()
                    ' On success the status goes back to sosFromDatabase, so a second SaveToDB
                    ' with no edits in between writes nothing.
                    bResult = G_objService.DB_ExecUpdateSQL(strSQL, False)
                    If bResult Then
                        lObjStatus = Fennoza.CalvoBex.SysConst.SysObjStatusConstants.sosFromDatabase
                        SaveToDB = True
                        Exit Function
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L2
                    End If
                ' An unedited loaded object needs no write and counts as saved.
                Case Fennoza.CalvoBex.SysConst.SysObjStatusConstants.sosFromDatabase
                    '2003-4-30
                    SaveToDB = True
                    Exit Function
                ' sosDeleted and any other status end here as an error, because ChangeObjStatus
                ' never moves an object out of sosDeleted.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L2
            End Select
        Else '2003-4-30
            strErrorMsg = "没有数据库联结!"
            GoTo L2
        End If
        Exit Function
L2:
        strErrorMsg = strErrorMsg & ErrorToString()
    End Function

    '////////////////////////////////////////////////////////////////////
    '// 函数：删除
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String
        On Error GoTo L1
        ' Without a key the current id is used; a negative result stops with an error message
        ' before any database call.
        If lKey < 0 Then lKey = lWMSProcessID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        Else
            Delete = False
        End If

        If G_objService.DB_IsConnect Then
            '
            If Not SubCheckDelete(lKey) Then Exit Function
            ' Both DELETE statements go to the server in one batch, joined by a line break, and
            ' remove the header row and all its detail rows for the same id.
            strSQL = "Delete From WMSMTProcess Where WMSProcessID= " & lKey & vbCrLf
            strSQL = strSQL + "Delete From WMSMTPrcDetail Where WMSProcessID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = Fennoza.CalvoBex.SysConst.SysObjStatusConstants.sosNothing
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            Delete = True
        Else '2003-4-30
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        '
        ClearData()
        '
        Exit Function
L1:
        strErrorMsg = strErrorMsg + ErrorToString()
    End Function

    '////////////////////////////////////////////////////////////////////
    '// 函数：从数据库载入
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim rs As Recordset
        Dim bResult As Boolean
        On Error GoTo L0
        ' The key is an Integer joined into the WHERE clause, so only a numeric id can reach this
        ' query.
        rs = G_objService.DB_ExecSelectSQL("Select * From WMSMTProcess Where WMSProcessID = " & lKey, False)

        ' An empty recordset means there is no row with this key; the caller treats False as a
        ' failed load.
        If (rs.EOF) Then
            rs.Close()
            LoadDataFromDB = False
            Exit Function
        Else
            LoadDataFromDB = True
        End If
        With rs
            ' Each column goes through a G_objService helper before assignment; the fields are set
            ' directly, which bypasses the setters, and the status is left for LoadFromDB to set.
            lProcessType = G_objService.SB_MyVal(.Fields("ProcessType").Value)
            strBomCode = G_objService.SB_MyTrim(.Fields("BomCode").Value)
            strRemberCode = G_objService.SB_MyTrim(.Fields("RemberCode").Value)
            strBomNameC = G_objService.SB_MyTrim(.Fields("BomNameC").Value)
            strBomNameE = G_objService.SB_MyTrim(.Fields("BomNameE").Value)
            lValidFlag = G_objService.SB_MyVal(.Fields("ValidFlag").Value)
            strProcessNote = G_objService.SB_MyTrim(.Fields("ProcessNote").Value)
            dtMakingDate = G_objService.DB_MyDate(.Fields("MakingDate").Value)
            strMakingPersonNo = G_objService.SB_MyTrim(.Fields("MakingPersonNo").Value)
            strCargoNo = G_objService.SB_MyTrim(.Fields("CargoNo").Value)
            lPackageID = G_objService.SB_MyTrim(.Fields("PackageID").Value)
            cCargoQty = G_objService.SB_MyVal(.Fields("CargoQty").Value)
            strPackageNo = G_objService.SB_MyTrim(.Fields("PackageNo").Value)
            strCustomerNo = G_objService.SB_MyTrim(.Fields("CustomerNo").Value)
            strWareHouseNo = G_objService.SB_MyTrim(.Fields("WareHouseNo").Value)

        End With
        rs.Close()
        '
        Exit Function
L0:
        ' Errors raised while reading columns land here, append their text and return False, which
        ' LoadFromDB then treats as a failed load.
        strErrorMsg = strErrorMsg + ErrorToString()
        LoadDataFromDB = False
    End Function

    '////////////////////////////////////////////////////////////////////
    '// 函数：获得SQL语句
    Private Function GetUpdateSQL() As String
        ' Builds an UPDATE that rewrites all 15 data columns of the row matching lWMSProcessID.
        ' Text goes through SB_FormatSQLString inside single quotes, and numbers go through CStr
        ' without quotes; for example, ProcessType 3 gives ProcessType=3.
        Dim strSQL As String
        '
        strSQL = "Update WMSMTProcess Set "
        strSQL = strSQL + "ProcessType=" + CStr(lProcessType) + ","
        strSQL = strSQL + "BomCode='" + G_objService.SB_FormatSQLString(strBomCode) + "',"
        strSQL = strSQL + "RemberCode='" + G_objService.SB_FormatSQLString(strRemberCode) + "',"
        strSQL = strSQL + "BomNameC='" + G_objService.SB_FormatSQLString(strBomNameC) + "',"
        strSQL = strSQL + "BomNameE='" + G_objService.SB_FormatSQLString(strBomNameE) + "',"
        strSQL = strSQL + "ValidFlag=" + CStr(lValidFlag) + ","
        strSQL = strSQL + "ProcessNote='" + G_objService.SB_FormatSQLString(strProcessNote) + "',"
        ' The default date from ClearData is written as '1900-01-01 00:00:00'.
        strSQL = strSQL + "MakingDate='" + Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "MakingPersonNo='" + G_objService.SB_FormatSQLString(strMakingPersonNo) + "',"
        strSQL = strSQL + "CargoNo='" + G_objService.SB_FormatSQLString(strCargoNo) + "',"
        strSQL = strSQL + "PackageID='" + G_objService.SB_FormatSQLString(lPackageID) + "',"
        strSQL = strSQL + "CargoQty=" + CStr(cCargoQty) + ","
        strSQL = strSQL + "PackageNo='" + G_objService.SB_FormatSQLString(strPackageNo) + "',"
        strSQL = strSQL + "CustomerNo='" + G_objService.SB_FormatSQLString(strCustomerNo) + "',"
        strSQL = strSQL + "WareHouseNo='" + G_objService.SB_FormatSQLString(strWareHouseNo) + "'"


        ' lWMSProcessID must hold the stored row's id here; SaveToDB calls this only in the
        ' sosHasChanged branch.
        strSQL = strSQL + " Where WMSProcessID=" + CStr(lWMSProcessID)
        '
        GetUpdateSQL = strSQL
    End Function
    '////////////////////////////////////////////////////////////////////
    '// 函数：获得SQL语句
    Private Function GetInsertSQL() As String
        ' The column list and the value list must keep the same order and count (15 each);
        ' WMSProcessID is left out because SaveToDB takes the new id from DB_GetInsertID.
        Dim strSQL As String

        strSQL = "Insert Into WMSMTProcess ("
        strSQL = strSQL & "ProcessType,"
        strSQL = strSQL & "BomCode,"
        strSQL = strSQL & "RemberCode,"
        strSQL = strSQL & "BomNameC,"
        strSQL = strSQL & "BomNameE,"
        strSQL = strSQL & "ValidFlag,"
        strSQL = strSQL & "ProcessNote,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "CargoNo,"
        strSQL = strSQL & "PackageID,"
        strSQL = strSQL & "CargoQty,"

        strSQL = strSQL & "PackageNo,"
        strSQL = strSQL & "CustomerNo,"
        strSQL = strSQL & "WareHouseNo"

        strSQL = strSQL & ") Values("
        strSQL = strSQL + CStr(lProcessType) + ","
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strBomCode) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strRemberCode) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strBomNameC) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strBomNameE) + "',"
        strSQL = strSQL + CStr(lValidFlag) + ","
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strProcessNote) + "',"
        strSQL = strSQL + "'" + Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strMakingPersonNo) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strCargoNo) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(lPackageID) + "',"
        ' CStr turns the Decimal quantity into a plain unquoted number, such as 1 for the
        ' ClearData default.
        strSQL = strSQL + CStr(cCargoQty) + ","
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strPackageNo) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strCustomerNo) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strWareHouseNo) + "'"


        strSQL = strSQL & ")"
        '
        GetInsertSQL = strSQL
    End Function


    '////////////////////////////////////////////////////////////////////
    '// 函数：清除数据
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Resets every field to the defaults for a new object: id -1 and status sosNothing, so
        ' SaveToDB inserts; ValidFlag and CargoQty default to 1, not 0.
        lObjStatus = Fennoza.CalvoBex.SysConst.SysObjStatusConstants.sosNothing
        lWMSProcessID = -1
        lProcessType = 0
        strBomCode = ""
        strRemberCode = ""
        strBomNameC = ""
        strBomNameE = ""
        lValidFlag = 1
        strProcessNote = ""
        ' The string literal is converted to a Date when it is assigned.
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""
        strCargoNo = ""
        lPackageID = ""
        cCargoQty = 1
        strPackageNo = ""
        strCustomerNo = ""
        strWareHouseNo = ""
    End Sub

    '////////////////////////////////////////////////////////////////////
    '// 函数：初始化
    Private Sub SetDefaultNew()
        ClearData()

    End Sub

    ''' <summary>
    ''' Only a loaded, unedited object moves to sosHasChanged; a new object stays sosNothing so it
    ''' is still inserted, and sosHasChanged and sosDeleted stay as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case Fennoza.CalvoBex.SysConst.SysObjStatusConstants.sosNothing
            Case Fennoza.CalvoBex.SysConst.SysObjStatusConstants.sosHasChanged
            Case Fennoza.CalvoBex.SysConst.SysObjStatusConstants.sosFromDatabase
                lObjStatus = Fennoza.CalvoBex.SysConst.SysObjStatusConstants.sosHasChanged
            Case Fennoza.CalvoBex.SysConst.SysObjStatusConstants.sosDeleted
        End Select
    End Sub

    '********************************************************************
    '// 检验：是否删除
    '// 入参：BOM ID
    '// 出参：是否正常
    Private Function SubCheckDelete(ByVal lMyBomID As Integer) As Boolean
        ' Delete passes the WMSProcessID here, and it is compared with WMSInPreItem.BomID; any
        ' matching row blocks the delete.
        Dim strSQL As String
        Dim rs As Recordset

        strSQL = "Select BomID From WMSInPreItem Where BomID=" & lMyBomID
        rs = G_objService.DB_ExecSelectSQL(strSQL, False)
        If (rs.EOF = False) Then
            rs.Close()
            strErrorMsg = "此BOM已经有加工记录，不可删除！"
            Return False
        End If
        rs.Close()
        '
        SubCheckDelete = True
    End Function
    '
    Private Function SubCheckUnique(ByVal strMyBomCode As String, ByVal strAttSQL As String) As Boolean
        ' Returns True when no other row uses the code; for example, with code "A1" and a row
        ' already holding "A1", the query returns a row and the result is False.
        Dim strSQL As String
        Dim rs As Recordset
        '
        If strMyBomCode.Length = 0 Then Return True
        '
        strSQL = "Select WMSProcessID From WMSMTProcess Where BomCode='" & G_objService.SB_FormatSQLString(strMyBomCode) & "'"
        ' The extra condition from SaveToDB's update branch is added to the query through
        ' SB_AddSQLString; the insert branch passes an empty string, so nothing is added.
        If strAttSQL.Length > 0 Then strSQL = G_objService.SB_AddSQLString(strSQL, strAttSQL)
        rs = G_objService.DB_ExecSelectSQL(strSQL, False)
        If rs.EOF Then
            rs.Close()
            Return True
        End If
        rs.Close()
        '
        Return False
    End Function
End Class
