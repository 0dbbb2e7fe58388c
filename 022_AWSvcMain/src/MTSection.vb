''' <summary>
''' Holds one row of the MTSection table in memory, keyed by SectionNo, and moves it to and from the
''' database through G_objService, which SetService sets only when the given server reports a
''' connection. Each property setter that really changes a value calls ChangeObjStatus, so
''' OBJ_SAME_DB_DATA becomes OBJ_MODIFIED while OBJ_NEW stays new. SaveToDB reads that status to
''' choose an INSERT from GetInsertSQL or an UPDATE from GetUpdateSQL. LoadFromDB, CopyFromDB and
''' Delete first fill the fields through LoadDataFromDB. The database methods report failure by
''' returning False and appending text to ErrorMessage.
''' </summary>
Public Class MTSection
    Inherits CalvoBex.SysBaseCargo

#Region " Class Constructors "

    ''' <summary>
    ''' Every field starts blank and the status starts as OBJ_NEW through ClearData, so a fresh
    ''' object is saved with an INSERT.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    '设置服务器对象的实例
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        ' A server without an open connection is rejected, G_objService keeps whatever it held
        ' before, and the caller must check the returned Boolean.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function
#End Region

#Region " Private Memeber Varibles Region "
    ''' <summary>
    ''' SaveToDB switches on this value; loading, saving, deleting, ClearData and ChangeObjStatus
    ''' are what move it.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants '对象的状态
    ''' <summary>
    ''' Messages are appended with &amp;= and ClearData does not reset this field, so text from
    ''' earlier failures stays in ErrorMessage.
    ''' </summary>
    Private strErrorMsg As String '错误信息

    'Version =1 Date=2000-07-06

    Private strSectionNo As String    '工段编码
    Private strSectionNameC As String '中文名称
    Private strSectionNameE As String '英文名称
    Private strRemberCode As String    '助忆码
    Private lValidFlag As Integer    '有效标志
    Private lDeleteFlag As Integer    '删除标志
    Private strNote As String       '备注
    Private strDepartmentNo As String '所属部门编码
    Private lSubLevel As Integer    '分段级数
    Private strStandarCode As String    '标准年假
    Private strFatherNo As String '上级工段编码
    Private strClassNo As String    '等级分类
    Private strMakingPersonNo As String '制表人编号
    ''' <summary>
    ''' ClearData sets this to 1900-01-01, and both SQL builders write it as quoted text in
    ''' yyyy-MM-dd HH:mm:ss form, e.g. '1900-01-01 00:00:00'.
    ''' </summary>
    Private dtMakingDate As Date '制表日期

#End Region

#Region " Public Property Region "
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal strVal As CalvoBex.SysConst.SysObjStatusConstants)
            ' The status is stored as given. Assigning OBJ_NEW also wipes every field through
            ' SetDefaultNew.
            If lObjStatus <> strVal Then
                lObjStatus = strVal
                If lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEW Then
                    Call SetDefaultNew()
                End If
            End If
        End Set
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property


    ''' <summary>
    ''' SectionNo is the key in every WHERE clause, so changing it after a load makes a later UPDATE
    ''' target the row with the new number, not the one that was loaded.
    ''' </summary>
    Public Property SectionNo() As String
        Get
            Return strSectionNo
        End Get

        Set(ByVal strVal As String)
            ' An equal value is skipped, so reassigning a field its current text leaves an
            ' OBJ_SAME_DB_DATA object unmodified and SaveToDB sends nothing.
            If strSectionNo <> strVal Then
                strSectionNo = strVal
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property SectionNameC() As String
        Get
            Return strSectionNameC
        End Get

        Set(ByVal strVal As String)
            If strSectionNameC <> strVal Then
                strSectionNameC = strVal
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property SectionNameE() As String
        Get
            Return strSectionNameE
        End Get

        Set(ByVal strVal As String)
            If strSectionNameE <> strVal Then
                strSectionNameE = strVal
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property RemberCode() As String
        Get
            Return strRemberCode
        End Get

        Set(ByVal strVal As String)
            If strRemberCode <> strVal Then
                strRemberCode = strVal
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' Integer columns are written into the SQL unquoted, e.g. ValidFlag=1.
    ''' </summary>
    Public Property ValidFlag() As Integer
        Get
            Return lValidFlag
        End Get

        Set(ByVal lVal As Integer)
            If lValidFlag <> lVal Then
                lValidFlag = lVal
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property DeleteFlag() As Integer
        Get
            Return lDeleteFlag
        End Get

        Set(ByVal lVal As Integer)
            If lDeleteFlag <> lVal Then
                lDeleteFlag = lVal
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property Note() As String
        Get
            Return strNote
        End Get

        Set(ByVal strVal As String)
            If strNote <> strVal Then
                strNote = strVal
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property DepartmentNo() As String
        Get
            Return strDepartmentNo
        End Get

        Set(ByVal strVal As String)
            If strDepartmentNo <> strVal Then
                strDepartmentNo = strVal
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property SubLevel() As Integer
        Get
            Return lSubLevel
        End Get

        Set(ByVal lVal As Integer)
            If lSubLevel <> lVal Then
                lSubLevel = lVal
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property StandarCode() As String
        Get
            Return strStandarCode
        End Get

        Set(ByVal strVal As String)
            If strStandarCode <> strVal Then
                strStandarCode = strVal
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property FatherNo() As String
        Get
            Return strFatherNo
        End Get

        Set(ByVal strVal As String)
            If strFatherNo <> strVal Then
                strFatherNo = strVal
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property ClassNo() As String
        Get
            Return strClassNo
        End Get

        Set(ByVal strVal As String)
            If strClassNo <> strVal Then
                strClassNo = strVal
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property MakingPersonNo() As String
        Get
            Return strMakingPersonNo
        End Get

        Set(ByVal strVal As String)
            If strMakingPersonNo <> strVal Then
                strMakingPersonNo = strVal
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property MakingDate() As Date
        Get
            Return dtMakingDate
        End Get

        Set(ByVal dtVal As Date)
            If dtMakingDate <> dtVal Then
                dtMakingDate = dtVal
                Call ChangeObjStatus()
            End If
        End Set
    End Property

#End Region


#Region " Database Operate Region "
    '从数据库中装载对象
    Public Function LoadFromDB(Optional ByVal strKey As String = "") As Boolean

        On Error GoTo L1
        ' An empty argument falls back to the current SectionNo.
        If strKey = "" Then
            strKey = strSectionNo
        End If

        ' With no key at all the function returns False with no message and leaves the fields
        ' untouched.
        If strKey = "" Then
            Exit Function
        End If

        Dim bIsOk As Boolean
        bIsOk = False
        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB fills every column except the key, which is why the key is stored
            ' here after a successful read.
            If LoadDataFromDB(strKey) Then
                strSectionNo = strKey
                bIsOk = True
            Else
                ' No matching row or a read error ends in L1, which clears all fields and sets
                ' OBJ_NEW, so no stale or partly loaded data survives a failed load.
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Only a successful load reaches this line, marking the fields as matching the database.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_SAME_DB_DATA

        Return bIsOk

' Runtime errors anywhere above also land here through On Error.
L1:
        Call ClearData()
        strErrorMsg &= ErrorToString()
        Return False

    End Function

    ''' <summary>
    ''' Loads a stored row but marks it OBJ_NEW so SaveToDB inserts it. E.g. CopyFromDB("S01") and
    ''' then SectionNo = "S02" keeps OBJ_NEW, because ChangeObjStatus ignores new objects, and
    ''' SaveToDB inserts S02 with the other fields of S01.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal strKey As String = "") As Boolean
        If strKey = "" Then
            strKey = strSectionNo
        End If

        If strKey = "" Then
            Return False
        End If

        ' An object already holding unmodified data for this key skips the database read and only
        ' changes status; a modified object is reloaded, so its edits are lost.
        If (strKey = strSectionNo) And (lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_SAME_DB_DATA) Then
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEW
            Return True
        End If

        If LoadFromDB(strKey) Then
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEW
            Return True
        Else
            Return False
        End If
    End Function
    '将对象保持在数据库中
    Public Function SaveToDB() As Boolean
        Dim strSQL As String
        On Error GoTo L1

        If G_objService.DB_IsConnect Then
            ' OBJ_NEW inserts, OBJ_MODIFIED updates, an unchanged object counts as saved without
            ' SQL, and OBJ_NOT_EXIST or any other value fails.
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEW
                    strSQL = GetInsertSQL()
                    ' A failed statement or a raised error reaches L1, so the status becomes
                    ' OBJ_SAME_DB_DATA only when the statement succeeded.
                    If Not G_objService.DB_ExecUpdateSQL(strSQL, False) Then strErrorMsg = "保存数据错误!" : GoTo L1
                    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_SAME_DB_DATA
                    SaveToDB = True
                Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_MODIFIED
                    strSQL = GetUpdateSQL()
                    If Not G_objService.DB_ExecUpdateSQL(strSQL, False) Then strErrorMsg = "保存数据错误!" : GoTo L1
                    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_SAME_DB_DATA
                    SaveToDB = True
                Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_SAME_DB_DATA
                    SaveToDB = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Keeps the success path from falling through into L1.
        Exit Function
L1:
        strErrorMsg &= ErrorToString()
        Return False
    End Function
    '删除对象
    Public Function Delete(Optional ByVal strKey As String = "") As Boolean
        On Error GoTo L1

        If strKey = "" Then
            strKey = strSectionNo
        End If

        If (strKey = "") Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Dim bIsOk As Boolean
        bIsOk = False
        If G_objService.DB_IsConnect Then
            ' The row is loaded first, so a missing key fails with the load-error message, after
            ' LoadFromDB has already cleared the fields and appended its own text.
            If LoadFromDB(strKey) Then
                Dim strSQL As String
                strSQL = "Delete MTSection Where SectionNo= '" & G_objService.SB_FormatSQLString(strKey) & "'"
                If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEW
                    bIsOk = True
                Else
                    strErrorMsg = "删除数据错误!"
                    GoTo L1
                End If
            Else
                strErrorMsg = "装载数据错误!"
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' After a successful delete the object is left blank and new, so the deleted values cannot
        ' be saved again without reassigning them.
        Call ClearData()
        Return bIsOk
' When the DELETE statement itself fails, this path does not clear anything, so the loaded row
' stays in memory with status OBJ_SAME_DB_DATA.
L1:
        strErrorMsg &= ErrorToString()
        Return False
    End Function

#End Region

#Region " Private Load Database Region "
    '装载数据
    Private Function LoadDataFromDB(ByVal strKey As String) As Boolean
        On Error GoTo L0

        Dim rsTmp As ADODB.Recordset
        Dim strSQL As String
        ' The key passes through SB_FormatSQLString before it is placed between quotes; the same
        ' is done for every string value in the other SQL builders.
        strSQL = "Select * From MTSection Where SectionNo = '" & G_objService.SB_FormatSQLString(strKey) & "'"

        rsTmp = G_objService.DB_ExecSelectSQL(strSQL, False)

        ' No match returns False without adding a message; LoadFromDB then clears the object.
        If rsTmp.EOF Then
            rsTmp.Close()
            Return False
        End If

        ' Columns are read by name, so a missing or renamed column raises an error that lands in
        ' L0.
        strSectionNameC = G_objService.SB_MyTrim(rsTmp("SectionNameC").Value)
        strSectionNameE = G_objService.SB_MyTrim(rsTmp("SectionNameE").Value)
        strRemberCode = G_objService.SB_MyTrim(rsTmp("RemberCode").Value)
        lValidFlag = G_objService.SB_MyVal(rsTmp("ValidFlag").Value)
        lDeleteFlag = G_objService.SB_MyVal(rsTmp("DeleteFlag").Value)
        strNote = G_objService.SB_MyTrim(rsTmp("Note").Value)
        strDepartmentNo = G_objService.SB_MyTrim(rsTmp("DepartmentNo").Value)
        lSubLevel = G_objService.SB_MyVal(rsTmp("SubLevel").Value)
        strStandarCode = G_objService.SB_MyTrim(rsTmp("StandarCode").Value)
        strFatherNo = G_objService.SB_MyTrim(rsTmp("FatherNo").Value)
        strClassNo = G_objService.SB_MyTrim(rsTmp("ClassNo").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsTmp("MakingPersonNo").Value)
        dtMakingDate = G_objService.DB_MyDate(rsTmp("MakingDate").Value)

        rsTmp.Close()
        Return True
L0:
        strErrorMsg &= ErrorToString()
        ' rsTmp is still Nothing if the select itself raised, so it is checked before closing.
        If Not rsTmp Is Nothing AndAlso rsTmp.State = ADODB.ObjectStateEnum.adStateOpen Then rsTmp.Close()
        Return False
    End Function

    '获得更新数据的SQL语句
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        ' Every column except SectionNo is rewritten, so all fields must hold their intended
        ' values, not only the changed ones.
        strSQL = "Update MTSection Set "
        strSQL &= "SectionNameC='" & G_objService.SB_FormatSQLString(strSectionNameC) & "',"
        strSQL &= "SectionNameE='" & G_objService.SB_FormatSQLString(strSectionNameE) & "',"
        strSQL &= "RemberCode='" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSQL &= "ValidFlag=" & lValidFlag & ","
        strSQL &= "DeleteFlag=" & lDeleteFlag & ","
        strSQL &= "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL &= "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL &= "SubLevel=" & lSubLevel & ","
        strSQL &= "StandarCode='" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strSQL &= "FatherNo='" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSQL &= "ClassNo='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL &= "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' The last column carries no trailing comma because the WHERE clause follows directly.
        strSQL &= "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "'"
        ' The key is matched as held in memory, without the UCase that GetInsertSQL applies.
        strSQL &= " Where SectionNo='" & G_objService.SB_FormatSQLString(strSectionNo) & "'"
        Return strSQL
    End Function

    '获得插入数据的SQL语句
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        ' The column list and the Values list must stay in the same order, one value per column.
        strSQL = "Insert Into MTSection ("
        strSQL &= "SectionNo,"
        strSQL &= "SectionNameC,"
        strSQL &= "SectionNameE,"
        strSQL &= "RemberCode,"
        strSQL &= "ValidFlag,"
        strSQL &= "DeleteFlag,"
        strSQL &= "Note,"
        strSQL &= "DepartmentNo,"
        strSQL &= "SubLevel,"
        strSQL &= "StandarCode,"
        strSQL &= "FatherNo,"
        strSQL &= "ClassNo,"
        strSQL &= "MakingPersonNo,"
        strSQL &= "MakingDate"
        strSQL &= ") Values("
        ' Only the insert upper-cases the key. E.g. SectionNo "ab1" is stored as "AB1" while the
        ' property still reads "ab1", and a following UPDATE then matches on "ab1".
        strSQL &= "'" & G_objService.SB_FormatSQLString(UCase(strSectionNo)) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strSectionNameC) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strSectionNameE) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSQL &= lValidFlag & ","
        strSQL &= lDeleteFlag & ","
        strSQL &= "'" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL &= lSubLevel & ","
        strSQL &= "'" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL &= "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "'"
        strSQL &= ")"
        Return strSQL
    End Function
#End Region

#Region " Private Class Operater Region "
    ''' <summary>
    ''' Public so callers can reset the object; it always leaves status OBJ_NEW whatever bCopy is.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEW
        strSectionNo = ""   '工段编码
        strSectionNameC = ""    '中文名称
        strSectionNameE = ""    '英文名称
        strRemberCode = ""  '助忆码
        lValidFlag = 0  '有效标志
        lDeleteFlag = 0 '删除标志
        strNote = ""    '备注
        strDepartmentNo = ""    '所属部门编码
        lSubLevel = 0   '分段级数
        strStandarCode = "" '标准年假
        strFatherNo = ""    '上级工段编码
        strClassNo = "" '等级分类
        strMakingPersonNo = ""  '制表人编号
        ' The string is converted to a Date on assignment.
        dtMakingDate = "1900-01-01"  '制表日期
    End Sub

    '新增对象时的类的默认设置
    Private Sub SetDefaultNew()
        Call ClearData(False)
    End Sub

    ''' <summary>
    ''' Only OBJ_SAME_DB_DATA changes, to OBJ_MODIFIED. OBJ_NEW stays new so an unsaved object is
    ''' still inserted, and OBJ_MODIFIED and OBJ_NOT_EXIST are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEW
            Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_MODIFIED
            Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_SAME_DB_DATA
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_MODIFIED
            Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_NOT_EXIST
        End Select
    End Sub

#End Region

End Class
