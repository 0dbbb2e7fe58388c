' Maps one row of the MTPort table, keyed by PortNo, onto an in-memory object and keeps a status
' that decides what SaveToDB writes. LoadFromDB fills the fields from the table and marks the
' object Load. The setters for every field except PortNo move Load to Updated through
' ChangeObjStatus. SaveToDB then runs an INSERT for Add, an UPDATE for Updated, or nothing for
' Load, and returns the status to Load after success. CopyFromDB turns a loaded row into an Add
' template, and MakeAddFromPortBack creates a row from the MTPortBack table, all through
' G_objService, which SetService assigns only when its connection is open.
Imports AWSvcMain
Imports CalvoBex
Imports CalvoBex.SysBaseCargo
Imports CalvoBex.SysConst
Imports ADODB

Namespace Global.CalraTix
Public Class MTPort
    Inherits SysBaseCargo

    ''' <summary>
    ''' Drives SaveToDB: Add inserts, Updated updates, and Load saves nothing. ClearData and a
    ''' successful Delete set it to 0.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Last failure text. Some paths assign it and others append with &amp;=, so text from an
    ''' earlier failure can remain in front of a newer message.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Row key. Every SELECT, UPDATE and DELETE here filters on it, and it is the only field whose
    ''' setter leaves the status untouched.
    ''' </summary>
    Private strPortNo As String
    Private strPortNameC As String
    Private strRemberCode As String
    Private strCountryNo As String
    Private strPortNameE As String
    Private strCityNo As String
    Private lPortType As Int32
    ''' <summary>
    ''' ClearData defaults this to 1, while the other numeric fields default to 0.
    ''' </summary>
    Private lValidFlag As Int32
    Private lDeleteFlag As Int32
    Private strNote As String
    Private lSubLevel As Int32
    Private strFatherNo As String
    Private strStandarCode As String
    Private strLinerNo As String
    Private lWeekenType As Int32
    Private strPortNameCFS As String
    Private strPortNameCY As String
    Private lDelayDays As Int32
    Private strClassNo As String

    ''' <summary>
    ''' A new object starts from the ClearData defaults with status 0.
    ''' </summary>
    Public Sub New()
        'by default, a new Item
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Only an open connection is accepted. On False, G_objService keeps its previous value, so
    ''' callers should check the result before loading or saving.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect() Then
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
            If lObjStatus <> Value Then lObjStatus = Value
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    Public Property PortNo() As String
        Get
            Return strPortNo
        End Get
        Set(ByVal Value As String)
            ' No ChangeObjStatus call here. A key change alone leaves a loaded object in Load, so
            ' SaveToDB writes nothing, and an Updated object's UPDATE targets the row with the new
            ' key.
            strPortNo = Value
        End Set
    End Property

    Public Property PortNameC() As String
        Get
            Return strPortNameC
        End Get
        Set(ByVal Value As String)
            ' Equal values return early, so reassigning the same text does not mark a loaded
            ' object Updated. The setters below follow the same pattern.
            If strPortNameC = Value Then Exit Property
            strPortNameC = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property RemberCode() As String
        Get
            Return strRemberCode
        End Get
        Set(ByVal Value As String)
            If strRemberCode = Value Then Exit Property
            strRemberCode = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property CountryNo() As String
        Get
            Return strCountryNo
        End Get
        Set(ByVal Value As String)
            If strCountryNo = Value Then Exit Property
            strCountryNo = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property PortNameE() As String
        Get
            Return strPortNameE
        End Get
        Set(ByVal Value As String)
            If strPortNameE = Value Then Exit Property
            strPortNameE = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property CityNo() As String
        Get
            Return strCityNo
        End Get
        Set(ByVal Value As String)
            If strCityNo = Value Then Exit Property
            strCityNo = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property PortType() As Int32
        Get
            Return lPortType
        End Get
        Set(ByVal Value As Int32)
            If lPortType = Value Then Exit Property
            lPortType = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property ValidFlag() As Int32
        Get
            Return lValidFlag
        End Get
        Set(ByVal Value As Int32)
            If lValidFlag = Value Then Exit Property
            lValidFlag = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property DeleteFlag() As Int32
        Get
            Return lDeleteFlag
        End Get
        Set(ByVal Value As Int32)
            If lDeleteFlag = Value Then Exit Property
            lDeleteFlag = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property Note() As String
        Get
            Return strNote
        End Get
        Set(ByVal Value As String)
            If strNote = Value Then Exit Property
            strNote = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property SubLevel() As Int32
        Get
            Return lSubLevel
        End Get
        Set(ByVal Value As Int32)
            If lSubLevel = Value Then Exit Property
            lSubLevel = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property FatherNo() As String
        Get
            Return strFatherNo
        End Get
        Set(ByVal Value As String)
            If strFatherNo = Value Then Exit Property
            strFatherNo = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property StandarCode() As String
        Get
            Return strStandarCode
        End Get
        Set(ByVal Value As String)
            If strStandarCode = Value Then Exit Property
            strStandarCode = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property LinerNo() As String
        Get
            Return strLinerNo
        End Get
        Set(ByVal Value As String)
            If strLinerNo = Value Then Exit Property
            strLinerNo = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property WeekenType() As Int32
        Get
            Return lWeekenType
        End Get
        Set(ByVal Value As Int32)
            If lWeekenType = Value Then Exit Property
            lWeekenType = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property DelayDays() As Int32
        Get
            Return lDelayDays
        End Get
        Set(ByVal Value As Int32)
            If lDelayDays = Value Then Exit Property
            lDelayDays = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property PortNameCFS() As String
        Get
            Return strPortNameCFS
        End Get
        Set(ByVal Value As String)
            If strPortNameCFS = Value Then Exit Property
            strPortNameCFS = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property PortNameCY() As String
        Get
            Return strPortNameCY
        End Get
        Set(ByVal Value As String)
            If strPortNameCY = Value Then Exit Property
            strPortNameCY = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property ClassNo() As String
        Get
            Return strClassNo
        End Get
        Set(ByVal Value As String)
            If strClassNo = Value Then Exit Property
            strClassNo = Value
            ChangeObjStatus()
        End Set
    End Property

    ' 装入指定的对象
    Public Function LoadFromDB(Optional ByVal strKey As String = "") As Boolean
        ' Any runtime error jumps to L1, which wipes the object.
        On Error GoTo L1
        ' An empty argument means reload the current key. If that is also empty, the call fails
        ' without touching the fields or the error text.
        If strKey = "" Then strKey = strPortNo
        If strKey = "" Then
            Return False
        End If

        Dim bRtn As Boolean = False
        If G_objService.DB_IsConnect() Then
            ' LoadDataFromDB returns False both for a missing row and for a trapped error, and
            ' either case ends at L1.
            If LoadDataFromDB(strKey) Then
                strPortNo = strKey
                bRtn = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Success leaves the object in Load, so later setter calls can flag it Updated.
        lObjStatus = SysObjStatusConstants.SysObjStatus_Load
        Return bRtn
L1:
        ' Failure clears every field including PortNo, so a failed reload loses the data held
        ' before the call.
        ClearData()
        strErrorMsg &= ErrorToString()
        Return False
    End Function

    ' 装入指定的对象
    Public Function CopyFromDB(Optional ByVal strKey As String = "") As Boolean
        If strKey = "" Then
            strKey = strPortNo
        End If

        If strKey = "" Then
            Return False
        ElseIf strKey = strPortNo And lObjStatus = SysObjStatusConstants.SysObjStatus_Load Then
            lObjStatus = SysObjStatusConstants.SysObjStatus_Add
            Return True
        Else
            ' Otherwise the row is read fresh. On failure, LoadFromDB has already cleared the
            ' object.
            If LoadFromDB(strKey) Then
                lObjStatus = SysObjStatusConstants.SysObjStatus_Add
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ' 保存到数据库中
    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        ' 保存
        If G_objService.DB_IsConnect() Then
            ' The status set by LoadFromDB, the setters, CopyFromDB or ClearData decides which
            ' statement, if any, runs.
            Select Case lObjStatus
                Case SysObjStatusConstants.SysObjStatus_Add
                    ' The duplicate check runs before the empty-key check, so an empty PortNo
                    ' first queries for a row with an empty key.
                    If CheckKeyExist(strPortNo) Then
                        SaveToDB = False
                        strErrorMsg = "保存失败: 当前编号的记录已经存在!"
                        Exit Function
                    End If
                    If strPortNo.Length = 0 Then
                        strErrorMsg = "编号不能为空!!"
                        Return False
                    End If
                    ' An empty ClassNo is filled from the MasterCargoType module parameter before
                    ' the INSERT is built. The object keeps that value afterwards, even if the
                    ' insert fails.
                    If strClassNo.Length = 0 Then
                        strClassNo = G_objService.LG_GetParaStr(SysServer.ModulePara.MasterCargoType)
                    End If
                    Dim strSQLTmp As String
                    strSQLTmp = GetInsertSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQLTmp, False) Then
                        ' Back to Load, so a second SaveToDB without changes does nothing.
                        lObjStatus = SysObjStatusConstants.SysObjStatus_Load
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.SysObjStatus_Updated
                    Dim strSQLTmp As String
                    strSQLTmp = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQLTmp, False) Then
                        lObjStatus = SysObjStatusConstants.SysObjStatus_Load
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' Nothing has changed since loading, so this counts as success without a query.
                Case SysObjStatusConstants.SysObjStatus_Load
                    Return True
                ' Any status other than Add, Updated or Load lands here.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        Exit Function
L1:
        ' Appends the current runtime error text after whatever message the failing branch set.
        strErrorMsg &= ErrorToString()
        Return False
    End Function

    ' 删除指定的对象
    Public Function Delete(Optional ByVal strKey As String = "") As Boolean
        Dim strSQLTmp As String = ""
        On Error GoTo L1
        ' An empty argument falls back to the current key. A non-empty argument may name a row
        ' other than the one this object holds.
        If strKey.Length = 0 Then
            strKey = strPortNo
        End If
        If strKey.Length = 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Dim bRtn As Boolean
        bRtn = False
        If G_objService.DB_IsConnect() Then
            ' The key is wrapped in single quotes after passing through SB_FormatSQLString, the
            ' same treatment every string value in this class receives.
            strSQLTmp &= "Delete MTPort Where PortNo= '" & G_objService.SB_FormatSQLString(strKey) & "'"
            If G_objService.DB_ExecUpdateSQL(strSQLTmp, False) Then
                lObjStatus = 0
                bRtn = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            bRtn = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' After a successful delete, the object is cleared whether or not strKey matched the held
        ' PortNo.
        ClearData()
        Return bRtn
L1:
        strErrorMsg &= ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Reads one row by key into the fields without changing the status. LoadFromDB sets the status
    ''' afterwards.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal strKey As String) As Boolean
        On Error GoTo L0
        Dim RdTmp As ADODB.Recordset
        RdTmp = G_objService.DB_ExecSelectSQL("Select * From MTPort Where PortNo = '" & G_objService.SB_FormatSQLString(strKey) & "'", False)
        ' No matching row: closes the recordset and reports False without setting a message, so
        ' LoadFromDB adds only the ErrorToString text.
        If RdTmp.EOF Then
            LoadDataFromDB = False
            RdTmp.Close()
            Exit Function
        End If

        LoadDataFromDB = True

        ' 将所有的属性值设置正确.
        strPortNo = strKey
        ' String columns go through SB_MyTrim and numeric ones through SB_MyVal before assignment.
        ' The same pairing is used in MakeAddFromPortBack.
        strPortNameC = G_objService.SB_MyTrim(RdTmp.Fields("PortNameC").Value)
        strRemberCode = G_objService.SB_MyTrim(RdTmp.Fields("RemberCode").Value)
        strCountryNo = G_objService.SB_MyTrim(RdTmp.Fields("CountryNo").Value)
        strPortNameE = G_objService.SB_MyTrim(RdTmp.Fields("PortNameE").Value)
        strCityNo = G_objService.SB_MyTrim(RdTmp.Fields("CityNo").Value)
        lPortType = G_objService.SB_MyVal(RdTmp.Fields("PortType").Value)
        lValidFlag = G_objService.SB_MyVal(RdTmp.Fields("ValidFlag").Value)
        lDeleteFlag = G_objService.SB_MyVal(RdTmp.Fields("DeleteFlag").Value)
        strNote = G_objService.SB_MyTrim(RdTmp.Fields("Note").Value)
        lSubLevel = G_objService.SB_MyVal(RdTmp.Fields("SubLevel").Value)
        strFatherNo = G_objService.SB_MyTrim(RdTmp.Fields("FatherNo").Value)
        strStandarCode = G_objService.SB_MyTrim(RdTmp.Fields("StandarCode").Value)
        strLinerNo = G_objService.SB_MyTrim(RdTmp.Fields("LinerNo").Value)
        lWeekenType = G_objService.SB_MyVal(RdTmp.Fields("WeekenType").Value)
        lDelayDays = G_objService.SB_MyVal(RdTmp.Fields("DelayDays").Value)
        strPortNameCFS = G_objService.SB_MyTrim(RdTmp.Fields("PortNameCFS").Value)
        strPortNameCY = G_objService.SB_MyTrim(RdTmp.Fields("PortNameCY").Value)
        strClassNo = G_objService.SB_MyTrim(RdTmp.Fields("ClassNo").Value)
        RdTmp.Close()

        Exit Function
L0:
        strErrorMsg &= ErrorToString()
        ' The recordset is closed only if it was created and is still open, since the error may
        ' occur before the query returns or after the close above.
        If Not RdTmp Is Nothing AndAlso RdTmp.State <> ADODB.ObjectStateEnum.adStateClosed Then RdTmp.Close()
        Return False
    End Function

    ''' <summary>
    ''' Writes every column except PortNo, which appears only in the WHERE clause. Numeric fields
    ''' are concatenated unquoted, and string fields are quoted after SB_FormatSQLString.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim StrSQLTmp As String = "Update MTPort Set "
        StrSQLTmp &= "PortNameC='" & G_objService.SB_FormatSQLString(strPortNameC) & "',"
        StrSQLTmp &= "RemberCode='" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        StrSQLTmp &= "CountryNo='" & G_objService.SB_FormatSQLString(strCountryNo) & "',"
        StrSQLTmp &= "PortNameE='" & G_objService.SB_FormatSQLString(strPortNameE) & "',"
        StrSQLTmp &= "CityNo='" & G_objService.SB_FormatSQLString(strCityNo) & "',"
        StrSQLTmp &= "PortType=" & lPortType & ","
        StrSQLTmp &= "ValidFlag=" & lValidFlag & ","
        StrSQLTmp &= "DeleteFlag=" & lDeleteFlag & ","
        StrSQLTmp &= "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"
        StrSQLTmp &= "SubLevel=" & lSubLevel & ","
        StrSQLTmp &= "FatherNo='" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        StrSQLTmp &= "StandarCode='" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        StrSQLTmp &= "LinerNo='" & G_objService.SB_FormatSQLString(strLinerNo) & "',"
        StrSQLTmp &= "WeekenType=" & lWeekenType & ","
        StrSQLTmp &= "DelayDays=" & lDelayDays & ","
        StrSQLTmp &= "PortNameCFS='" & G_objService.SB_FormatSQLString(strPortNameCFS) & "',"
        StrSQLTmp &= "ClassNo='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        StrSQLTmp &= "PortNameCY='" & G_objService.SB_FormatSQLString(strPortNameCY) & "'"
        StrSQLTmp &= " Where PortNo='" & G_objService.SB_FormatSQLString(strPortNo) & "'"
        Return StrSQLTmp
    End Function


    ''' <summary>
    ''' The column list and the value list follow the same order, with ClassNo before PortNameCY. A
    ''' new column must go at the matching position in both lists.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim StrSQLTmp As String = "Insert Into MTPort ("
        StrSQLTmp &= "PortNo,"
        StrSQLTmp &= "PortNameC,"
        StrSQLTmp &= "RemberCode,"
        StrSQLTmp &= "CountryNo,"
        StrSQLTmp &= "PortNameE,"
        StrSQLTmp &= "CityNo,"
        StrSQLTmp &= "PortType,"
        StrSQLTmp &= "ValidFlag,"
        StrSQLTmp &= "DeleteFlag,"
        StrSQLTmp &= "Note,"
        StrSQLTmp &= "SubLevel,"
        StrSQLTmp &= "FatherNo,"
        StrSQLTmp &= "StandarCode,"
        StrSQLTmp &= "LinerNo,"
        StrSQLTmp &= "WeekenType,"
        StrSQLTmp &= "DelayDays,"
        StrSQLTmp &= "PortNameCFS,"
        StrSQLTmp &= "ClassNo,"
        StrSQLTmp &= "PortNameCY"
        StrSQLTmp &= ") Values("
        StrSQLTmp &= "'" & G_objService.SB_FormatSQLString(strPortNo) & "',"
        StrSQLTmp &= "'" & G_objService.SB_FormatSQLString(strPortNameC) & "',"
        StrSQLTmp &= "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        StrSQLTmp &= "'" & G_objService.SB_FormatSQLString(strCountryNo) & "',"
        StrSQLTmp &= "'" & G_objService.SB_FormatSQLString(strPortNameE) & "',"
        StrSQLTmp &= "'" & G_objService.SB_FormatSQLString(strCityNo) & "',"
        StrSQLTmp &= lPortType & ","
        StrSQLTmp &= lValidFlag & ","
        StrSQLTmp &= lDeleteFlag & ","
        StrSQLTmp &= "'" & G_objService.SB_FormatSQLString(strNote) & "',"
        StrSQLTmp &= lSubLevel & ","
        StrSQLTmp &= "'" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        StrSQLTmp &= "'" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        StrSQLTmp &= "'" & G_objService.SB_FormatSQLString(strLinerNo) & "',"
        StrSQLTmp &= lWeekenType & ","
        StrSQLTmp &= lDelayDays & ","
        StrSQLTmp &= "'" & G_objService.SB_FormatSQLString(strPortNameCFS) & "',"
        StrSQLTmp &= "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        StrSQLTmp &= "'" & G_objService.SB_FormatSQLString(strPortNameCY) & "'"
        StrSQLTmp &= ")"
        Return StrSQLTmp
    End Function

    ' 清除对象的所有属性
    Public Sub ClearData()
        ' Status 0 is also what a successful Delete leaves behind.
        lObjStatus = 0

        strPortNo = ""
        strPortNameC = ""
        strRemberCode = ""
        strCountryNo = ""
        strPortNameE = ""
        strCityNo = ""
        lPortType = 0
        ' ValidFlag is the one field whose default is not zero or empty.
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

    ' 将所有的属性设置为Default
    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ' 改变对象的状态
    Private Sub ChangeObjStatus()
        ' Only a Load status changes, to Updated. Add stays Add, so a copied or new object is
        ' still inserted, and Updated and Del are left as they are.
        Select Case lObjStatus
            Case SysObjStatusConstants.SysObjStatus_Add
                'Do-Nothing
                'Don't Changed

            Case SysObjStatusConstants.SysObjStatus_Updated
                'Do-Nothing
            Case SysObjStatusConstants.SysObjStatus_Load
                lObjStatus = SysObjStatusConstants.SysObjStatus_Updated

            Case SysObjStatusConstants.SysObjStatus_Del
                'Do-Nothing
                'Don't Changed
        End Select
    End Sub

    ''' <summary>
    ''' True when any row with this key exists. SaveToDB uses it to refuse an INSERT whose key is
    ''' already stored.
    ''' </summary>
    Private Function CheckKeyExist(ByVal strNo As String) As Boolean
        Dim RdTmp As ADODB.Recordset
        RdTmp = G_objService.DB_ExecSelectSQL("Select PortNo From MTPort Where PortNo='" & G_objService.SB_FormatSQLString(strNo) & "'", False)
        If RdTmp.EOF Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Restores a port from MTPortBack into MTPort through a separate MTPort instance. This
    ''' object's fields are not changed, and it is used only to carry the error text.
    ''' </summary>
    Public Function MakeAddFromPortBack(ByVal strMyPortNo As String) As Boolean
        Dim objPort As New MTPort
        Dim StrSQLTmp As String
        Dim RdTmp As ADODB.Recordset
        objPort.SetService(G_objService)
        ' A key already in MTPort is refused. LoadFromDB also returns False for connection or
        ' query errors, and those cases continue to the MTPortBack lookup.
        If objPort.LoadFromDB(strMyPortNo) = False Then
            StrSQLTmp = "Select * From MTPortBack Where PortNo ='" & G_objService.SB_FormatSQLString(strMyPortNo) & "'"
            RdTmp = G_objService.DB_ExecSelectSQL(StrSQLTmp, False)
            ' When MTPortBack has no row, the function returns False without setting an error
            ' message.
            If Not RdTmp.EOF Then
                ' Starts from the ClearData defaults, so every field not copied below keeps its
                ' default value.
                objPort.ClearData()
                objPort.PortNo = G_objService.SB_MyTrim(RdTmp.Fields("PortNo").Value)
                objPort.PortNameC = G_objService.SB_MyTrim(RdTmp.Fields("PortNameC").Value)
                objPort.RemberCode = G_objService.SB_MyTrim(RdTmp.Fields("RemberCode").Value)
                objPort.CountryNo = G_objService.SB_MyTrim(RdTmp.Fields("CountryNo").Value)
                objPort.PortNameE = G_objService.SB_MyTrim(RdTmp.Fields("PortNameE").Value)
                objPort.CityNo = G_objService.SB_MyTrim(RdTmp.Fields("CityNo").Value)
                objPort.PortType = G_objService.SB_MyVal(RdTmp.Fields("PortType").Value)
                objPort.ValidFlag = G_objService.SB_MyVal(RdTmp.Fields("ValidFlag").Value)
                objPort.DeleteFlag = G_objService.SB_MyVal(RdTmp.Fields("DeleteFlag").Value)
                objPort.Note = G_objService.SB_MyTrim(RdTmp.Fields("Note").Value)
                objPort.SubLevel = G_objService.SB_MyVal(RdTmp.Fields("SubLevel").Value)
                objPort.FatherNo = G_objService.SB_MyTrim(RdTmp.Fields("FatherNo").Value)
                objPort.StandarCode = G_objService.SB_MyTrim(RdTmp.Fields("StandarCode").Value)
                objPort.LinerNo = G_objService.SB_MyTrim(RdTmp.Fields("LinerNo").Value)
                ' Only columns up to LinerNo are copied. WeekenType, DelayDays, PortNameCFS,
                ' PortNameCY and ClassNo keep their defaults, and an empty ClassNo is filled from
                ' the module parameter only if SaveToDB takes the Add branch.
                If objPort.SaveToDB() Then
                    MakeAddFromPortBack = True
                Else
                    ' The helper object's message is copied so callers can read it from this
                    ' instance.
                    strErrorMsg = objPort.ErrorMessage
                    MakeAddFromPortBack = False
                End If
            End If
        Else
            strErrorMsg = strMyPortNo & "港口已经存在!"
            MakeAddFromPortBack = False
        End If

    End Function

End Class
End Namespace
