' Keeps one row of the MTContainerType table in memory as fields, and reads, inserts, updates and
' deletes that row through the database service held in G_objService. A status value drives
' saving: ClearData marks the object New, a successful load or save marks it Local, and a property
' setter that changes a value moves a Local object to Modify. SaveToDB then picks an INSERT, an
' UPDATE or no write from that status. SetService must have supplied a connected service before
' the database methods run. The public database methods report failure by returning False and
' leaving text in ErrorMessage.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex
Public Class MTContainerType
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Save state read by SaveToDB and moved by ChangeObjStatus, LoadFromDB, CopyFromDB, SaveToDB,
    ''' Delete and ClearData; the ObjStatus property also lets a caller set it directly.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' The error exits append to this text rather than replace it, so messages from earlier
    ''' failures stay until a path assigns it outright, such as an empty key in SaveToDB or Delete.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Primary key of the row. LoadDataFromDB never fills it; LoadFromDB stores it after a
    ''' successful read. The remaining fields map one to one onto table columns of the same name.
    ''' </summary>
    Private strContainerTypeNo As String
    Private strContainerTypeNameC As String
    Private strStandarCode As String
    Private cEqualToCount As Decimal
    ''' <summary>
    ''' ClearData sets this to 1, while the other numeric fields reset to 0.
    ''' </summary>
    Private lValidFlag As Integer
    Private strRemberCode As String
    Private strContainerTypeNameE As String
    Private lDeleteFlag As Integer
    Private strNote As String
    Private lSubLevel As Integer
    Private strFatherNo As String
    Private cConWeight As Decimal
    Private cConCapacity As Decimal
    Private cConMaxWT As Decimal
    Private lUnitType As Integer
    Private strClassNo As String
    Private cConLength As Decimal
    Private cConWidth As Decimal
    Private cConHeight As Decimal
    Private lConInnerType As Integer
    Private cOuterWid As Decimal
    Private cOuterHei As Decimal
    Private cOuterLen As Decimal

    ''' <summary>
    ''' Every new instance starts in the New state with cleared fields, so it saves as an insert.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Call SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Stores the service only when it reports an open connection; on False the service already
    ''' held stays in place. Every database method here goes through this service.
    ''' </summary>
    Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Assigns directly without ChangeObjStatus, so a caller can force Obj_Modify to make
            ' SaveToDB issue an UPDATE, or set a state other than New, Modify or Local to make
            ' SaveToDB fail.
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

    Public Property ContainerTypeNo() As String
        Get
            ContainerTypeNo = strContainerTypeNo
        End Get
        Set(ByVal Value As String)
            ' Unlike the other setters, this one never calls ChangeObjStatus, so changing only the
            ' key leaves the status alone. The key is also what GetUpdateSQL puts in its WHERE
            ' clause and what CopyFromDB compares against.
            strContainerTypeNo = Value
        End Set
    End Property

    Public Property ContainerTypeNameC() As String
        Get
            ContainerTypeNameC = strContainerTypeNameC
        End Get
        Set(ByVal Value As String)
            ' Each setter assigns and calls ChangeObjStatus only when the value differs, so
            ' writing back an unchanged value keeps a Local object Local and SaveToDB skips the
            ' write.
            If strContainerTypeNameC <> Value Then
                strContainerTypeNameC = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StandarCode() As String
        Get
            StandarCode = strStandarCode
        End Get
        Set(ByVal Value As String)
            If strStandarCode <> Value Then
                strStandarCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property EqualToCount() As Decimal
        Get
            EqualToCount = cEqualToCount
        End Get
        Set(ByVal Value As Decimal)
            ' Decimal comparison is by value, so replacing 1.0 with 1.00 counts as equal and does
            ' not mark the object modified.
            If cEqualToCount <> Value Then
                cEqualToCount = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ValidFlag() As Integer
        Get
            ValidFlag = lValidFlag
        End Get
        Set(ByVal Value As Integer)
            If lValidFlag <> Value Then
                lValidFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property RemberCode() As String
        Get
            RemberCode = strRemberCode
        End Get
        Set(ByVal Value As String)
            If strRemberCode <> Value Then
                strRemberCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ContainerTypeNameE() As String
        Get
            ContainerTypeNameE = strContainerTypeNameE
        End Get
        Set(ByVal Value As String)
            If strContainerTypeNameE <> Value Then
                strContainerTypeNameE = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DeleteFlag() As Integer
        Get
            DeleteFlag = lDeleteFlag
        End Get
        Set(ByVal Value As Integer)
            If lDeleteFlag <> Value Then
                lDeleteFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Note() As String
        Get
            Note = strNote
        End Get
        Set(ByVal Value As String)
            If strNote <> Value Then
                strNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SubLevel() As Integer
        Get
            SubLevel = lSubLevel
        End Get
        Set(ByVal Value As Integer)
            If lSubLevel <> Value Then
                lSubLevel = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FatherNo() As String
        Get
            FatherNo = strFatherNo
        End Get
        Set(ByVal Value As String)
            If strFatherNo <> Value Then
                strFatherNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConWeight() As Decimal
        Get
            ConWeight = cConWeight
        End Get
        Set(ByVal Value As Decimal)
            If cConWeight <> Value Then
                cConWeight = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConCapacity() As Decimal
        Get
            ConCapacity = cConCapacity
        End Get
        Set(ByVal Value As Decimal)
            If cConCapacity <> Value Then
                cConCapacity = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConMaxWT() As Decimal
        Get
            ConMaxWT = cConMaxWT
        End Get
        Set(ByVal Value As Decimal)
            If cConMaxWT <> Value Then
                cConMaxWT = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property UnitType() As Integer
        Get
            UnitType = lUnitType
        End Get
        Set(ByVal Value As Integer)
            If lUnitType <> Value Then
                lUnitType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ClassNo() As String
        Get
            ClassNo = strClassNo
        End Get
        Set(ByVal Value As String)
            If strClassNo <> Value Then
                strClassNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConLength() As Decimal
        Get
            ConLength = cConLength
        End Get
        Set(ByVal Value As Decimal)
            If cConLength <> Value Then
                cConLength = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConWidth() As Decimal
        Get
            ConWidth = cConWidth
        End Get
        Set(ByVal Value As Decimal)
            If cConWidth <> Value Then
                cConWidth = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConHeight() As Decimal
        Get
            ConHeight = cConHeight
        End Get
        Set(ByVal Value As Decimal)
            If cConHeight <> Value Then
                cConHeight = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConInnerType() As Integer
        Get
            ConInnerType = lConInnerType
        End Get
        Set(ByVal Value As Integer)
            If lConInnerType <> Value Then
                lConInnerType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OuterWid() As Decimal
        Get
            OuterWid = cOuterWid
        End Get
        Set(ByVal Value As Decimal)
            If cOuterWid <> Value Then
                cOuterWid = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OuterHei() As Decimal
        Get
            OuterHei = cOuterHei
        End Get
        Set(ByVal Value As Decimal)
            If cOuterHei <> Value Then
                cOuterHei = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OuterLen() As Decimal
        Get
            OuterLen = cOuterLen
        End Get
        Set(ByVal Value As Decimal)
            If cOuterLen <> Value Then
                cOuterLen = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads the row for strKey, or for the current key when strKey is empty, into the fields. On
    ''' success the key is stored and the status becomes Local. On a missing row, no connection or a
    ''' raised error, ClearData wipes the object, including its key, and False is returned.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal strKey As String = "") As Boolean
        On Error GoTo L1

        If strKey = "" Then strKey = strContainerTypeNo

        ' When both the argument and the current key are empty, it returns False at once, without
        ' clearing data or setting a message.
        If strKey = "" Then Return False
        LoadFromDB = False

        If G_objService.DB_IsConnect() Then
            ' A missing row comes back as False and is sent to the same exit as a raised error.
            If LoadDataFromDB(strKey) Then
                strContainerTypeNo = strKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Reached only on success; marks the fields as matching the stored row.
        lObjStatus = SysConst.SysObjStatusConstants.Obj_Local
        Exit Function
L1:
        ' LoadDataFromDB may have filled some fields before failing, and this clear also resets
        ' the status to New, so no half-filled object is left looking Local.
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function


    ''' <summary>
    ''' Turns the object into an unsaved copy of a stored row: the fields come from the row and the
    ''' status is set to New, so the next SaveToDB inserts. The key stays that of the source row, so
    ''' the caller has to set a different ContainerTypeNo first. Otherwise the insert stops at the
    ''' existing-key check while the source row is still stored.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal strKey As String = "") As Boolean

        ' An empty key or a negative numeric value selects the key this object already holds.
        If strKey = "" OrElse (IsNumeric(strKey) AndAlso CDbl(strKey) < 0) Then strKey = strContainerTypeNo
        ' Example: called with "-5" on an object whose key is empty, the key stays empty, both
        ' tests hold, and the result is False without a database read.
        If strKey = "" OrElse (IsNumeric(strKey) AndAlso CDbl(strKey) < 0) Then
            'Not defined key or defined wrong key
            CopyFromDB = False

        ElseIf strKey = strContainerTypeNo And lObjStatus = SysConst.SysObjStatusConstants.Obj_Local Then
            ' The key already matches and the fields already reflect the stored row, so only the
            ' status changes. A Modify object falls through to LoadFromDB instead, which replaces
            ' its unsaved edits with the stored values.
            lObjStatus = SysConst.SysObjStatusConstants.Obj_New
            CopyFromDB = True

        ElseIf LoadFromDB(strKey) Then
            lObjStatus = SysConst.SysObjStatusConstants.Obj_New
            CopyFromDB = True

        Else
            CopyFromDB = False

        End If

    End Function

    ''' <summary>
    ''' Writes the object according to its status. New inserts after checking the key, Modify
    ''' updates the row named by the current key, Local returns True without touching the database,
    ''' and anything else fails. Both writes set the status to Local on success.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        Dim strSQL As String
        On Error GoTo L1
        If G_objService.DB_IsConnect() Then
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.Obj_New
                    ' This exit and the existing-key exit below replace strErrorMsg and leave
                    ' without the append done at L1.
                    If strContainerTypeNo.Length = 0 Then
                        strErrorMsg = "编号不能为空!!"
                        Return False
                    End If
                    ' The key is set to upper case before the check, as GetInsertSQL writes it.
                    strContainerTypeNo = UCase(strContainerTypeNo)
                    ' An existing row with the same upper-case key is reported as a failure, and
                    ' the INSERT is not run.
                    If CheckKeyExist(strContainerTypeNo) Then
                        SaveToDB = False
                        strErrorMsg = "保存失败: 当前编号的记录已经存在!"
                        Exit Function

                    End If
                    If Me.strClassNo.Length = 0 Then
                        ' An empty ClassNo is filled from service parameter 106 before the INSERT
                        ' is built; the value stays in the field afterwards.
                        Me.strClassNo = G_objService.LG_GetParaStr(106)
                    End If
                    strSQL = GetInsertSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Obj_Local
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                Case SysConst.SysObjStatusConstants.Obj_Modify
                    ' The UPDATE rewrites every non-key column from the fields, not just the
                    ' changed ones.
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.Obj_Local
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If

                Case SysConst.SysObjStatusConstants.Obj_Local
                    ' Nothing changed since the last load or save, so success is reported without
                    ' a write.
                    SaveToDB = True

                Case Else
                    ' Reached for Obj_Deleted or any other value set through ObjStatus.
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1

            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        Exit Function

L1:
        ' The status is left as it was, so the caller can correct fields and call SaveToDB again.
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function


    ''' <summary>
    ''' Deletes the row for strKey, or for the current key when strKey is empty, then clears this
    ''' object. The clear happens even when strKey names a different row from the one held, so after
    ''' a successful delete the object is empty and New.
    ''' </summary>
    Public Function Delete(Optional ByVal strKey As String = "") As Boolean
        Dim strSQL As String = ""
        On Error GoTo L1

        If strKey.Length = 0 Then strKey = strContainerTypeNo
        If strKey.Length = 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect() Then
            ' Single quotes in the key are doubled to keep the value inside the literal; for key
            ' O'X the clause reads ContainerTypeNo= 'O''X'. The key is used as given, not
            ' upper-cased as on insert.
            strSQL = strSQL & "Delete MTContainerType Where ContainerTypeNo= " & "'" & Replace(strKey, "'", "''") & "'"
            ' Success rests only on DB_ExecUpdateSQL returning True; a key that matches no row is
            ' not checked separately here.
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysConst.SysObjStatusConstants.Obj_New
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
        Call ClearData()
        Exit Function

L1:
        ' On failure the object keeps its fields and status.
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Fills every field except the key from the first row returned for strKey; LoadFromDB stores
    ''' the key itself. A missing row closes the recordset and returns False without an error
    ''' message. Strings pass through SB_MyTrim and numbers through SB_MyVal, and the numeric
    ''' results reach Integer and Decimal fields by implicit conversion under Option Strict Off.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal strKey As String) As Boolean
        'Load data identify by strkey
        On Error GoTo L0
        Dim rs As Recordset
        rs = G_objService.DB_ExecSelectSQL("Select * From MTContainerType Where ContainerTypeNo = '" & Replace(strKey, "'", "''") & "'", False)
        If rs.EOF Then
            LoadDataFromDB = False
            rs.Close()
            Exit Function
        End If

        LoadDataFromDB = True
        strContainerTypeNameC = G_objService.SB_MyTrim(rs.Fields("ContainerTypeNameC").Value)
        strStandarCode = G_objService.SB_MyTrim(rs.Fields("StandarCode").Value)
        cEqualToCount = G_objService.SB_MyVal(rs.Fields("EqualToCount").Value)
        lValidFlag = G_objService.SB_MyVal(rs.Fields("ValidFlag").Value)
        strRemberCode = G_objService.SB_MyTrim(rs.Fields("RemberCode").Value)
        strContainerTypeNameE = G_objService.SB_MyTrim(rs.Fields("ContainerTypeNameE").Value)
        lDeleteFlag = G_objService.SB_MyVal(rs.Fields("DeleteFlag").Value)
        strNote = G_objService.SB_MyTrim(rs.Fields("Note").Value)
        lSubLevel = G_objService.SB_MyVal(rs.Fields("SubLevel").Value)
        strFatherNo = G_objService.SB_MyTrim(rs.Fields("FatherNo").Value)
        cConWeight = G_objService.SB_MyVal(rs.Fields("ConWeight").Value)
        cConCapacity = G_objService.SB_MyVal(rs.Fields("ConCapacity").Value)
        cConMaxWT = G_objService.SB_MyVal(rs.Fields("ConMaxWT").Value)
        lUnitType = G_objService.SB_MyVal(rs.Fields("UnitType").Value)
        strClassNo = G_objService.SB_MyTrim(rs.Fields("ClassNo").Value)
        cConLength = G_objService.SB_MyVal(rs.Fields("ConLength").Value)
        cConWidth = G_objService.SB_MyVal(rs.Fields("ConWidth").Value)
        cConHeight = G_objService.SB_MyVal(rs.Fields("ConHeight").Value)
        lConInnerType = G_objService.SB_MyVal(rs.Fields("ConInnerType").Value)
        cOuterWid = G_objService.SB_MyVal(rs.Fields("OuterWid").Value)
        cOuterHei = G_objService.SB_MyVal(rs.Fields("OuterHei").Value)
        cOuterLen = G_objService.SB_MyVal(rs.Fields("OuterLen").Value)
        rs.Close()

        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' rs is still Nothing if the SELECT itself raised, so it is checked before closing.
        If Not rs Is Nothing AndAlso rs.State = ObjectStateEnum.adStateOpen Then rs.Close()
        LoadDataFromDB = False
    End Function

    ''' <summary>
    ''' Builds one UPDATE that sets all 22 non-key columns. Text goes through SB_FormatSQLString
    ''' inside quotes, numbers are concatenated in their string form, and the key in the WHERE
    ''' clause has its quotes doubled with Replace.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update MTContainerType Set "
        strSQL = strSQL & "ContainerTypeNameC='" & G_objService.SB_FormatSQLString(strContainerTypeNameC) & "',"
        strSQL = strSQL & "StandarCode='" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strSQL = strSQL & "EqualToCount=" & cEqualToCount & ","
        strSQL = strSQL & "ValidFlag=" & lValidFlag & ","
        strSQL = strSQL & "RemberCode='" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSQL = strSQL & "ContainerTypeNameE='" & G_objService.SB_FormatSQLString(strContainerTypeNameE) & "',"
        strSQL = strSQL & "DeleteFlag=" & lDeleteFlag & ","
        strSQL = strSQL & "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL = strSQL & "SubLevel=" & lSubLevel & ","
        strSQL = strSQL & "FatherNo='" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSQL = strSQL & "ConWeight=" & cConWeight & ","
        strSQL = strSQL & "ConCapacity=" & cConCapacity & ","
        strSQL = strSQL & "ConMaxWT=" & cConMaxWT & ","
        strSQL = strSQL & "ClassNo='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & "UnitType=" & lUnitType & ","
        strSQL = strSQL & "ConLength=" & cConLength & ","
        strSQL = strSQL & "ConWidth=" & cConWidth & ","
        strSQL = strSQL & "ConHeight=" & cConHeight & ","
        strSQL = strSQL & "ConInnerType=" & lConInnerType & ","
        strSQL = strSQL & "OuterWid=" & cOuterWid & ","
        strSQL = strSQL & "OuterHei=" & cOuterHei & ","
        strSQL = strSQL & "OuterLen=" & cOuterLen & ""

        ' The WHERE clause uses the key as currently held, so a key changed after loading aims the
        ' UPDATE at the row with the new key.
        strSQL = strSQL & " Where ContainerTypeNo='" & Replace(strContainerTypeNo, "'", "''") & "'"
        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' Builds the INSERT for all 23 columns. The column list and the value list are matched by
    ''' position, so a column added or moved in one list must be added or moved at the same place in
    ''' the other.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into MTContainerType ("
        strSQL = strSQL & "ContainerTypeNo,"
        strSQL = strSQL & "ContainerTypeNameC,"
        strSQL = strSQL & "StandarCode,"
        strSQL = strSQL & "EqualToCount,"
        strSQL = strSQL & "ValidFlag,"
        strSQL = strSQL & "RemberCode,"
        strSQL = strSQL & "ContainerTypeNameE,"
        strSQL = strSQL & "DeleteFlag,"
        strSQL = strSQL & "Note,"
        strSQL = strSQL & "SubLevel,"
        strSQL = strSQL & "FatherNo,"
        strSQL = strSQL & "ConWeight,"
        strSQL = strSQL & "ConCapacity,"
        strSQL = strSQL & "ConMaxWT,"
        strSQL = strSQL & "ClassNo,"
        strSQL = strSQL & "UnitType,"
        strSQL = strSQL & "ConLength,"
        strSQL = strSQL & "ConWidth,"
        strSQL = strSQL & "ConHeight,"
        strSQL = strSQL & "ConInnerType,"
        strSQL = strSQL & "OuterWid,"
        strSQL = strSQL & "OuterHei,"
        strSQL = strSQL & "OuterLen"
        strSQL = strSQL & ") Values("

        ' The key is stored in upper case. SaveToDB has already set strContainerTypeNo to upper
        ' case as well.
        strSQL = strSQL & "'" & Replace(UCase(strContainerTypeNo), "'", "''") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContainerTypeNameC) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strSQL = strSQL & cEqualToCount & ","
        strSQL = strSQL & lValidFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContainerTypeNameE) & "',"
        strSQL = strSQL & lDeleteFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL = strSQL & lSubLevel & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSQL = strSQL & cConWeight & ","
        strSQL = strSQL & cConCapacity & ","
        strSQL = strSQL & cConMaxWT & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & lUnitType & ","
        strSQL = strSQL & cConLength & ","
        strSQL = strSQL & cConWidth & ","
        strSQL = strSQL & cConHeight & ","
        strSQL = strSQL & lConInnerType & ","
        strSQL = strSQL & cOuterWid & ","
        strSQL = strSQL & cOuterHei & ","
        strSQL = strSQL & cOuterLen & ""
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL

    End Function
    ''' <summary>
    ''' Resets every field to its default and the status to New. Being public, it also lets a caller
    ''' start a blank record before setting properties and calling SaveToDB.
    ''' </summary>
    Public Sub ClearData()

        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Obj_New


        strContainerTypeNo = ""
        strContainerTypeNameC = ""
        strStandarCode = ""
        cEqualToCount = 0
        lValidFlag = 1
        strRemberCode = ""
        strContainerTypeNameE = ""
        lDeleteFlag = 0
        strNote = ""
        lSubLevel = 0
        strFatherNo = ""
        cConWeight = 0
        cConCapacity = 0
        cConMaxWT = 0
        lUnitType = 0
        strClassNo = ""
        cConLength = 0
        cConWidth = 0
        cConHeight = 0
        lConInnerType = 0
        cOuterWid = 0
        cOuterHei = 0
        cOuterLen = 0

    End Sub

    Private Sub SetDefaultNew()
        '  Set default value when create new object
        '
        Call ClearData()

    End Sub

    ''' <summary>
    ''' Only a Local object moves to Modify. New stays New, so an unsaved record is still inserted;
    ''' Modify stays Modify; Deleted stays Deleted, which SaveToDB rejects.
    ''' </summary>
    Private Sub ChangeObjStatus()
        '  Change the status of object from Local to Modify
        '

        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.Obj_New
                'Do noting
                Exit Sub
            Case SysConst.SysObjStatusConstants.Obj_Modify
                'Do noting
                Exit Sub
            Case SysConst.SysObjStatusConstants.Obj_Local
                lObjStatus = SysConst.SysObjStatusConstants.Obj_Modify
            Case SysConst.SysObjStatusConstants.Obj_Deleted
                'Do noting
                Exit Sub
        End Select

    End Sub

    ''' <summary>
    ''' Reports whether a row has exactly this key by selecting only the key column and testing EOF.
    ''' It has no error exit of its own, so an error raised here goes to the caller's handler, which
    ''' in SaveToDB is L1.
    ''' </summary>
    Private Function CheckKeyExist(ByVal strNo As String) As Boolean
        Dim rs As Recordset
        rs = G_objService.DB_ExecSelectSQL("Select ContainerTypeNo From MTContainerType Where ContainerTypeNo='" & Replace(strNo, "'", "''") & "'", False)
        If rs.EOF Then
            CheckKeyExist = False
        Else
            CheckKeyExist = True
        End If
        rs.Close()
    End Function
End Class
