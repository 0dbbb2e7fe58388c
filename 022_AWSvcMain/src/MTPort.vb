' Keeps one row of the MTPort table in memory as fields and loads, inserts, updates and deletes
' that row by its PortNo key through G_objService. A status field drives saving: LoadFromDB marks
' the object loaded, and every property setter except PortNo moves a loaded object to changed.
' SaveToDB then issues an INSERT for a new object, an UPDATE for a changed one, and nothing for a
' loaded one. Each database method reads G_objService, so it must be set, for example by
' SetService, before they run. Failures return False and leave text in ErrorMessage;
' MakeAddFromPortBack builds a new MTPort row from a row of the MTPortBack table.
Option Strict Off
Option Explicit On

Imports CalvoBex.SysConst
Imports ADODB


Public Class MTPort
    Inherits CalvoBex.SysBaseCargo
    ''' <summary>
    ''' Decides what SaveToDB does: NEW inserts, CHANGE updates, LOAD writes nothing. The
    ''' constructor, ClearData, Delete and CopyFromDB set it to NEW, and LoadFromDB and a successful
    ''' save set it to LOAD.
    ''' </summary>
    Dim lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' The error paths append to this text and nothing in the class resets it, so after several
    ''' failed calls ErrorMessage can hold text from earlier failures as well.
    ''' </summary>
    Dim strErrorMsg As String
    ''' <summary>
    ''' The row key. It is the fallback key for LoadFromDB, CopyFromDB and Delete, the value checked
    ''' for duplicates before an insert, and the WHERE value of the UPDATE.
    ''' </summary>
    Dim strPortNo As String
    Dim strPortNameC As String
    Dim strRemberCode As String
    Dim strCountryNo As String
    Dim strPortNameE As String
    Dim strCityNo As String
    Dim lPortType As Integer
    Dim lValidFlag As Integer
    Dim lDeleteFlag As Integer
    Dim strNote As String
    Dim lSubLevel As Integer
    Dim strFatherNo As String
    Dim strStandarCode As String
    Dim strLinerNo As String
    Dim lWeekenType As Integer
    Dim strPortNameCFS As String
    Dim strPortNameCY As String
    Dim lDelayDays As Integer
    Dim strClassNo As String

    ''' <summary>
    ''' ClearData leaves a fresh object in NEW with default values, so a first SaveToDB on it
    ''' inserts.
    ''' </summary>
    Sub New()
        MyBase.New()
        Call SetDefaultNew()
    End Sub

    ''' <summary>
    ''' The service object is stored only when it reports an open connection. On False, G_objService
    ''' keeps whatever value it had before.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' Callers can force the save path through this setter. For example, setting CHANGE on
            ' a NEW object makes SaveToDB run an UPDATE instead of an INSERT.
            If lObjStatus <> Value Then lObjStatus = Value
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    '*****************************************************************
    '* Member: PortNo
    '*****************************************************************
    Public Property PortNo() As String
        Get
            Return strPortNo
        End Get
        Set(ByVal strValue As String)
            ' Unlike the other setters, this one never calls ChangeObjStatus. Giving a loaded
            ' object a new PortNo leaves it in LOAD, so SaveToDB writes nothing, and if the object
            ' is already CHANGE, the UPDATE targets the row with the new key.
            strPortNo = strValue
        End Set
    End Property

    '*****************************************************************
    '* Member: PortNameC
    '*****************************************************************
    Public Property PortNameC() As String
        Get
            Return strPortNameC
        End Get
        Set(ByVal strValue As String)
            ' Every setter below follows this pattern. Assigning the value already held exits
            ' early, so a loaded object stays in LOAD and SaveToDB writes nothing. Only a
            ' different value reaches ChangeObjStatus.
            If strPortNameC = strValue Then Exit Property
            strPortNameC = strValue
            Call ChangeObjStatus()
        End Set
    End Property

    '*****************************************************************
    '* Member: RemberCode
    '*****************************************************************
    Public Property RemberCode() As String
        Get
            Return strRemberCode
        End Get
        Set(ByVal strValue As String)
            If strRemberCode = strValue Then Exit Property
            strRemberCode = strValue
            Call ChangeObjStatus()
        End Set
    End Property

    '*****************************************************************
    '* Member: CountryNo
    '*****************************************************************
    Public Property CountryNo() As String
        Get
            Return strCountryNo
        End Get
        Set(ByVal strValue As String)
            If strCountryNo = strValue Then Exit Property
            strCountryNo = strValue
            Call ChangeObjStatus()
        End Set
    End Property

    '*****************************************************************
    '* Member: PortNameE
    '*****************************************************************
    Public Property PortNameE() As String
        Get
            Return strPortNameE
        End Get
        Set(ByVal strValue As String)
            If strPortNameE = strValue Then Exit Property
            strPortNameE = strValue
            Call ChangeObjStatus()
        End Set
    End Property

    '*****************************************************************
    '* Member: CityNo
    '*****************************************************************
    Public Property CityNo() As String
        Get
            Return strCityNo
        End Get
        Set(ByVal strValue As String)
            If strCityNo = strValue Then Exit Property
            strCityNo = strValue
            Call ChangeObjStatus()
        End Set
    End Property

    '*****************************************************************
    '* Member: PortType
    '*****************************************************************
    Public Property PortType() As Integer
        Get
            Return lPortType
        End Get
        Set(ByVal lValue As Integer)
            If lPortType = lValue Then Exit Property
            lPortType = lValue
            Call ChangeObjStatus()
        End Set
    End Property

    '*****************************************************************
    '* Member: ValidFlag
    '*****************************************************************
    Public Property ValidFlag() As Integer
        Get
            Return lValidFlag
        End Get
        Set(ByVal lValue As Integer)
            If lValidFlag = lValue Then Exit Property
            lValidFlag = lValue
            Call ChangeObjStatus()
        End Set
    End Property

    '*****************************************************************
    '* Member: DeleteFlag
    '*****************************************************************
    Public Property DeleteFlag() As Integer
        Get
            Return lDeleteFlag
        End Get
        Set(ByVal lValue As Integer)
            If lDeleteFlag = lValue Then Exit Property
            lDeleteFlag = lValue
            Call ChangeObjStatus()
        End Set
    End Property

    '*****************************************************************
    '* Member: Note
    '*****************************************************************
    Public Property Note() As String
        Get
            Return strNote
        End Get
        Set(ByVal strValue As String)
            If strNote = strValue Then Exit Property
            strNote = strValue
            Call ChangeObjStatus()
        End Set
    End Property

    '*****************************************************************
    '* Member: SubLevel
    '*****************************************************************
    Public Property SubLevel() As Integer
        Get
            Return lSubLevel
        End Get
        Set(ByVal lValue As Integer)
            If lSubLevel = lValue Then Exit Property
            lSubLevel = lValue
            Call ChangeObjStatus()
        End Set
    End Property

    '*****************************************************************
    '* Member: FatherNo
    '*****************************************************************
    Public Property FatherNo() As String
        Get
            Return strFatherNo
        End Get
        Set(ByVal strValue As String)
            If strFatherNo = strValue Then Exit Property
            strFatherNo = strValue
            Call ChangeObjStatus()
        End Set
    End Property

    '*****************************************************************
    '* Member: StandarCode
    '*****************************************************************
    Public Property StandarCode() As String
        Get
            Return strStandarCode
        End Get
        Set(ByVal strValue As String)
            If strStandarCode = strValue Then Exit Property
            strStandarCode = strValue
            Call ChangeObjStatus()
        End Set
    End Property

    '*****************************************************************
    '* Member: LinerNo
    '*****************************************************************
    Public Property LinerNo() As String
        Get
            Return strLinerNo
        End Get
        Set(ByVal strValue As String)
            If strLinerNo = strValue Then Exit Property
            strLinerNo = strValue
            Call ChangeObjStatus()
        End Set
    End Property

    '*****************************************************************
    '* Member: WeekenType
    '*****************************************************************
    Public Property WeekenType() As Integer
        Get
            Return lWeekenType
        End Get
        Set(ByVal lValue As Integer)
            If lWeekenType = lValue Then Exit Property
            lWeekenType = lValue
            Call ChangeObjStatus()
        End Set
    End Property
    '*****************************************************************
    '* Member: DelayDays
    '*****************************************************************
    Public Property DelayDays() As Integer
        Get
            Return lDelayDays
        End Get
        Set(ByVal lValue As Integer)
            If lDelayDays = lValue Then Exit Property
            lDelayDays = lValue
            Call ChangeObjStatus()
        End Set
    End Property
    '*****************************************************************
    '* Member: PortNameCFS
    '*****************************************************************
    Public Property PortNameCFS() As String
        Get
            Return strPortNameCFS
        End Get
        Set(ByVal strValue As String)
            If strPortNameCFS = strValue Then Exit Property
            strPortNameCFS = strValue
            Call ChangeObjStatus()
        End Set
    End Property
    '*****************************************************************
    '* Member: PortNameCY
    '*****************************************************************
    Public Property PortNameCY() As String
        Get
            Return strPortNameCY
        End Get
        Set(ByVal strValue As String)
            If strPortNameCY = strValue Then Exit Property
            strPortNameCY = strValue
            Call ChangeObjStatus()
        End Set
    End Property
    '*****************************************************************
    '* Member: ClassNo
    '*****************************************************************
    Public Property ClassNo() As String
        Get
            Return strClassNo
        End Get
        Set(ByVal strValue As String)
            If strClassNo = strValue Then Exit Property
            strClassNo = strValue
            Call ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Fills the object from the row with the given key, or with the current PortNo when no key is
    ''' passed. It returns False without touching the database when both are empty.
    ''' </summary>
    Function LoadFromDB(Optional ByVal strKey As String = "") As Boolean
        On Error GoTo L1
        If strKey = "" Then strKey = strPortNo
        If strKey = "" Then Return False
        Dim blnRtn As Boolean = False
        If G_objService.DB_IsConnect = True Then
            If LoadDataFromDB(strKey) = True Then
                ' LoadDataFromDB has already stored the key. This assignment only keeps the two in
                ' step.
                strPortNo = strKey
                blnRtn = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' LOAD is set only on this success path, so any later setter that changes a value moves
        ' the object to CHANGE.
        lObjStatus = SysObjStatusConstants.SYSOBJECT_STATUS_LOAD
        Return blnRtn
L1:
        ' Any failure, including a key that matches no row, wipes every field including PortNo and
        ' resets the status to NEW. A caller cannot rely on the old values after a failed load.
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function
    ''' <summary>
    ''' Loads a row as a template for a new record: the values are read, but the status is NEW, so
    ''' the next SaveToDB tries an INSERT.
    ''' </summary>
    Function CopyFromDB(Optional ByVal strKey As String = "") As Boolean
        If strKey = "" Then strKey = strPortNo
        If strKey = "" Then Return False
        ' Shortcut for an object already loaded under the same key. No reread takes place; the
        ' status only flips to NEW. For example, after LoadFromDB("A1"), CopyFromDB() returns True
        ' at once, and the caller must set a different PortNo before saving, or the duplicate
        ' check refuses the insert.
        If strKey = strPortNo And lObjStatus = SysObjStatusConstants.SYSOBJECT_STATUS_LOAD Then
            lObjStatus = SysObjStatusConstants.SYSOBJECT_STATUS_NEW
            Return True
        End If
        ' LoadFromDB sets LOAD on success, and this overrides it with NEW. On failure the fields
        ' are already cleared.
        If Me.LoadFromDB(strKey) = True Then
            lObjStatus = SysObjStatusConstants.SYSOBJECT_STATUS_NEW
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Writes the object according to its status and returns True when the row in the table matches
    ''' the object afterwards. In LOAD state that requires no SQL at all.
    ''' </summary>
    Function SaveToDB() As Boolean
        On Error GoTo L1
        Dim mblnRtn As Boolean
        Dim mstrSql As String
        If G_objService.DB_IsConnect = True Then
            Select Case lObjStatus
                Case SysObjStatusConstants.SYSOBJECT_STATUS_NEW
                    '判断主键是否存在
                    If CheckKeyExist(strPortNo) = True Then             '检查主键
                        SaveToDB = False
                        strErrorMsg = "保存失败: 当前编号的记录已经存在!"
                        Exit Function
                    End If
                    If strPortNo.Length = 0 Then
                        strErrorMsg = "编号不能为空!!"
                        Return False
                    End If
                    ' A new row with no ClassNo takes a default from the service's parameter
                    ' lookup. The field is changed on this object as well, not only in the SQL.
                    If strClassNo.Length = 0 Then
                        strClassNo = G_objService.LG_GetParaStr(106)
                    End If
                    mstrSql = GetInsertSQL()
                    ' On success the status becomes LOAD, so calling SaveToDB again without
                    ' changes does nothing and returns True.
                    If G_objService.DB_ExecUpdateSQL(mstrSql, False) Then
                        lObjStatus = SysObjStatusConstants.SYSOBJECT_STATUS_LOAD
                        mblnRtn = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.SYSOBJECT_STATUS_CHANGE
                    ' The UPDATE rewrites every column except PortNo, so all fields must hold
                    ' current values, not only the ones the caller changed.
                    mstrSql = Me.GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(mstrSql, False) Then
                        lObjStatus = SysObjStatusConstants.SYSOBJECT_STATUS_LOAD
                        mblnRtn = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' Nothing has changed since the load or last save, so there is nothing to write.
                Case SysObjStatusConstants.SYSOBJECT_STATUS_LOAD
                    mblnRtn = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        Return mblnRtn
L1:
        ' Appends the runtime error text to any message set before the jump.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function
    ''' <summary>
    ''' Deletes the row whose key is passed, or the current PortNo when none is passed. An empty
    ''' result is refused before any SQL runs.
    ''' </summary>
    Function Delete(Optional ByVal strKey As String = "") As Boolean
        Dim strSQL As String = ""
        On Error GoTo L1
        If strKey.Length = 0 Then strKey = strPortNo
        If strKey.Length = 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False
        If G_objService.DB_IsConnect = True Then
            ' The key used here can differ from the PortNo of the loaded object. Either way, a
            ' successful delete clears this object below.
            strSQL = strSQL & "Delete MTPort Where PortNo= '" & G_objService.SB_FormatSQLString(strKey) & "'"
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                lObjStatus = SysObjStatusConstants.SYSOBJECT_STATUS_NEW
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
        ' After a delete the object is blank and NEW, so filling it and calling SaveToDB inserts a
        ' fresh row.
        Call ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Reads one row into the fields. It returns False with no error text when the key matches
    ''' nothing, and leaves status handling to LoadFromDB.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal strKey As String) As Boolean
        On Error GoTo L0
        Dim myrec As Recordset
        Dim mstrSQL As String
        mstrSQL = "Select * From MTPort Where PortNo = " & "'" & G_objService.SB_FormatSQLString(strKey) & "'"
        myrec = G_objService.DB_ExecSelectSQL(mstrSQL, False)
        ' No matching row: the recordset is closed and False is returned. LoadFromDB then clears
        ' the object.
        If myrec.EOF = True Then
            LoadDataFromDB = False
            myrec.Close()
            Exit Function
        Else
            LoadDataFromDB = True
            strPortNo = strKey
            ' Fields are assigned directly instead of through the properties, so loading never
            ' triggers ChangeObjStatus. String columns pass through SB_MyTrim and numeric columns
            ' through SB_MyVal.
            strPortNameC = G_objService.SB_MyTrim(myrec.Fields.Item("PortNameC").Value)
            strRemberCode = G_objService.SB_MyTrim(myrec.Fields.Item("RemberCode").Value)
            strCountryNo = G_objService.SB_MyTrim(myrec.Fields.Item("CountryNo").Value)
            strPortNameE = G_objService.SB_MyTrim(myrec.Fields.Item("PortNameE").Value)
            strCityNo = G_objService.SB_MyTrim(myrec.Fields.Item("CityNo").Value)
            lPortType = G_objService.SB_MyVal(myrec.Fields.Item("PortType").Value)
            lValidFlag = G_objService.SB_MyVal(myrec.Fields.Item("ValidFlag").Value)
            lDeleteFlag = G_objService.SB_MyVal(myrec.Fields.Item("DeleteFlag").Value)
            strNote = G_objService.SB_MyTrim(myrec.Fields.Item("Note").Value)
            lSubLevel = G_objService.SB_MyVal(myrec.Fields.Item("SubLevel").Value)
            strFatherNo = G_objService.SB_MyTrim(myrec.Fields.Item("FatherNo").Value)
            strStandarCode = G_objService.SB_MyTrim(myrec.Fields.Item("StandarCode").Value)
            strLinerNo = G_objService.SB_MyTrim(myrec.Fields.Item("LinerNo").Value)
            lWeekenType = G_objService.SB_MyVal(myrec.Fields.Item("WeekenType").Value)
            lDelayDays = G_objService.SB_MyVal(myrec.Fields.Item("DelayDays").Value)
            strPortNameCFS = G_objService.SB_MyTrim(myrec.Fields.Item("PortNameCFS").Value)
            strPortNameCY = G_objService.SB_MyTrim(myrec.Fields.Item("PortNameCY").Value)
            strClassNo = G_objService.SB_MyTrim(myrec.Fields.Item("ClassNo").Value)
        End If
        myrec.Close()
        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' On an error the recordset may be unassigned or already closed, so it is closed only when
        ' it exists and is open.
        If Not myrec Is Nothing AndAlso myrec.State = ObjectStateEnum.adStateOpen Then myrec.Close()
        Return False
    End Function

    ''' <summary>
    ''' Builds one UPDATE that sets every non-key column from the fields. String values are quoted
    ''' after SB_FormatSQLString, and numbers are appended bare.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update MTPort Set "
        strSQL = strSQL & "PortNameC='" & G_objService.SB_FormatSQLString(strPortNameC) & "',"
        strSQL = strSQL & "RemberCode='" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSQL = strSQL & "CountryNo='" & G_objService.SB_FormatSQLString(strCountryNo) & "',"
        strSQL = strSQL & "PortNameE='" & G_objService.SB_FormatSQLString(strPortNameE) & "',"
        strSQL = strSQL & "CityNo='" & G_objService.SB_FormatSQLString(strCityNo) & "',"
        ' Integer fields go into the SQL as bare numbers without quotes. For example, a PortType
        ' of 2 gives PortType=2.
        strSQL = strSQL & "PortType=" & lPortType & ","
        strSQL = strSQL & "ValidFlag=" & lValidFlag & ","
        strSQL = strSQL & "DeleteFlag=" & lDeleteFlag & ","
        strSQL = strSQL & "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL = strSQL & "SubLevel=" & lSubLevel & ","
        strSQL = strSQL & "FatherNo='" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSQL = strSQL & "StandarCode='" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strSQL = strSQL & "LinerNo='" & G_objService.SB_FormatSQLString(strLinerNo) & "',"
        strSQL = strSQL & "WeekenType=" & lWeekenType & ","
        strSQL = strSQL & "DelayDays=" & lDelayDays & ","
        strSQL = strSQL & "PortNameCFS='" & G_objService.SB_FormatSQLString(strPortNameCFS) & "',"
        strSQL = strSQL & "ClassNo='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & "PortNameCY='" & G_objService.SB_FormatSQLString(strPortNameCY) & "'"
        ' The row is found by the current PortNo, not by the key it was loaded with.
        strSQL = strSQL & " Where PortNo='" & G_objService.SB_FormatSQLString(strPortNo) & "'"
        Return strSQL
    End Function

    ''' <summary>
    ''' Builds the INSERT with the column list and the value list in the same order. ClassNo comes
    ''' before PortNameCY in both, so a new column has to be added at the same position in both
    ''' lists.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into MTPort ("
        strSQL = strSQL & "PortNo,"
        strSQL = strSQL & "PortNameC,"
        strSQL = strSQL & "RemberCode,"
        strSQL = strSQL & "CountryNo,"
        strSQL = strSQL & "PortNameE,"
        strSQL = strSQL & "CityNo,"
        strSQL = strSQL & "PortType,"
        strSQL = strSQL & "ValidFlag,"
        strSQL = strSQL & "DeleteFlag,"
        strSQL = strSQL & "Note,"
        strSQL = strSQL & "SubLevel,"
        strSQL = strSQL & "FatherNo,"
        strSQL = strSQL & "StandarCode,"
        strSQL = strSQL & "LinerNo,"
        strSQL = strSQL & "WeekenType,"
        strSQL = strSQL & "DelayDays,"
        strSQL = strSQL & "PortNameCFS,"
        strSQL = strSQL & "ClassNo,"
        strSQL = strSQL & "PortNameCY"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPortNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPortNameC) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCountryNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPortNameE) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCityNo) & "',"
        strSQL = strSQL & lPortType & ","
        strSQL = strSQL & lValidFlag & ","
        strSQL = strSQL & lDeleteFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL = strSQL & lSubLevel & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLinerNo) & "',"
        strSQL = strSQL & lWeekenType & ","
        strSQL = strSQL & lDelayDays & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPortNameCFS) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPortNameCY) & "'"
        strSQL = strSQL & ")"
        Return strSQL
    End Function
    ''' <summary>
    ''' Resets every field to its default and the status to NEW. Being public, it also lets callers
    ''' blank a loaded object before filling it as a new record. ErrorMessage is left as it is.
    ''' </summary>
    Sub ClearData()
        lObjStatus = SysObjStatusConstants.SYSOBJECT_STATUS_NEW
        strPortNo = ""
        strPortNameC = ""
        strRemberCode = ""
        strCountryNo = ""
        strPortNameE = ""
        strCityNo = ""
        lPortType = 0
        ' ValidFlag is the only field with a non-zero default, so a new record is valid unless the
        ' caller sets otherwise.
        lValidFlag = 1
        lDeleteFlag = 0
        strNote = ""
        lSubLevel = 0
        strFatherNo = ""
        strStandarCode = ""
        strLinerNo = ""
        lWeekenType = 0
        lDelayDays = 0
        strPortNameCFS = ""
        strPortNameCY = ""
        strClassNo = ""
    End Sub
    ''' <summary>
    ''' Called only from the constructor, so a new instance starts with the same defaults as
    ''' ClearData.
    ''' </summary>
    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub
    ''' <summary>
    ''' Only LOAD moves, and it moves to CHANGE. NEW stays NEW, so editing a new object still
    ''' inserts; CHANGE and USED are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.SYSOBJECT_STATUS_NEW
            Case SysObjStatusConstants.SYSOBJECT_STATUS_CHANGE
            Case SysObjStatusConstants.SYSOBJECT_STATUS_LOAD
                lObjStatus = SysObjStatusConstants.SYSOBJECT_STATUS_CHANGE
            Case SysObjStatusConstants.SYSOBJECT_STATUS_USED
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' True when a row with this PortNo already exists. SaveToDB uses it to refuse an INSERT that
    ''' would duplicate the key.
    ''' </summary>
    Private Function CheckKeyExist(ByVal strNo As String) As Boolean
        Dim myRec As Recordset
        myRec = G_objService.DB_ExecSelectSQL("Select PortNo From MTPort Where PortNo='" & G_objService.SB_FormatSQLString(strNo) & "'", False)
        CheckKeyExist = Not myRec.EOF
        myRec.Close()
    End Function

    ''' <summary>
    ''' Creates an MTPort row from the MTPortBack row with the same PortNo, but only when MTPort has
    ''' no such row yet. It returns True only when the insert succeeds.
    ''' </summary>
    Public Function MakeAddFromPortBack(ByVal strMyPortNo As String) As Boolean
        Dim objMtPort As MTPort
        Dim strSQL As String
        Dim myRec As Recordset
        ' The work is done on a separate instance, so the fields and status of this object stay
        ' untouched; only its ErrorMessage can change.
        objMtPort = New MTPort
        Call objMtPort.SetService(G_objService)

        ' A successful load means the port already exists in MTPort. A failed load has already
        ' cleared the temporary object.
        If objMtPort.LoadFromDB(strMyPortNo) = False Then
            strSQL = "Select * From MTPortBack Where PortNo ='" & G_objService.SB_FormatSQLString(strMyPortNo) & "'"
            myRec = G_objService.DB_ExecSelectSQL(strSQL, False)
            ' When MTPortBack has no such row either, the function returns its default of False
            ' and sets no error text.
            If myRec.EOF = False Then
                ' ClearData puts the object in NEW, and ChangeObjStatus leaves NEW as it is. The
                ' setters below therefore keep it new, and SaveToDB performs an INSERT.
                Call objMtPort.ClearData()
                objMtPort.PortNo = G_objService.SB_MyTrim(myRec.Fields.Item("PortNo").Value)
                objMtPort.PortNameC = G_objService.SB_MyTrim(myRec.Fields.Item("PortNameC").Value)
                objMtPort.RemberCode = G_objService.SB_MyTrim(myRec.Fields.Item("RemberCode").Value)
                objMtPort.CountryNo = G_objService.SB_MyTrim(myRec.Fields.Item("CountryNo").Value)
                objMtPort.PortNameE = G_objService.SB_MyTrim(myRec.Fields.Item("PortNameE").Value)
                objMtPort.CityNo = G_objService.SB_MyTrim(myRec.Fields.Item("CityNo").Value)
                objMtPort.PortType = G_objService.SB_MyVal(myRec.Fields.Item("PortType").Value)
                objMtPort.ValidFlag = G_objService.SB_MyVal(myRec.Fields.Item("ValidFlag").Value)
                objMtPort.DeleteFlag = G_objService.SB_MyVal(myRec.Fields.Item("DeleteFlag").Value)
                objMtPort.Note = G_objService.SB_MyTrim(myRec.Fields.Item("Note").Value)
                objMtPort.SubLevel = G_objService.SB_MyVal(myRec.Fields.Item("SubLevel").Value)
                objMtPort.FatherNo = G_objService.SB_MyTrim(myRec.Fields.Item("FatherNo").Value)
                objMtPort.StandarCode = G_objService.SB_MyTrim(myRec.Fields.Item("StandarCode").Value)
                objMtPort.LinerNo = G_objService.SB_MyTrim(myRec.Fields.Item("LinerNo").Value)
                ' Only fourteen columns are copied from MTPortBack. WeekenType, DelayDays,
                ' PortNameCFS, PortNameCY and ClassNo keep the ClearData defaults, and the empty
                ' ClassNo is filled by SaveToDB's default.
                If objMtPort.SaveToDB = True Then
                    MakeAddFromPortBack = True
                Else
                    strErrorMsg = objMtPort.ErrorMessage
                    MakeAddFromPortBack = False
                End If
            Else
            End If
        Else
            ' Assigns the message instead of appending, so this branch replaces any earlier error
            ' text.
            strErrorMsg = strMyPortNo & "港口已经存在!"
            MakeAddFromPortBack = False
        End If

    End Function
End Class
