' Holds one vessel record in memory and moves it to and from the MTVessle table through the
' service in G_objService, which SetService assigns only when that service reports a live
' connection. Property setters record edits by calling ChangeObjStatus, which moves a DBLoaded
' object to Changed. LoadFromDB fills the fields through LoadDataFromDB and marks the object
' DBLoaded. SaveToDB picks GetInsertSQL or GetUpdateSQL from that status. Loads and updates find
' the row by the integer key lVessleNo, while Delete matches the string VessleNo value. Every
' failure returns False and leaves its text in ErrorMessage.
Option Explicit On

' 船名
''' <summary>
''' One row of table MTVessle. The status in lObjStatus decides what SaveToDB does: New inserts,
''' Changed updates, DBLoaded does nothing.
''' </summary>
Public Class MTVessle
    Inherits CalvoBex.SysBaseCargo
    '-------------------------------------
    '对象状态
    Dim lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' No method here clears this field. Failure paths either overwrite it or append
    ''' ErrorToString() to it, so after a later success it still holds the text of the last failure.
    ''' </summary>
    Dim strErrorMsg As String   ' 最后的操作错误信息
    '-----------------------------------------------------
    ' 船名
    Dim strVessleNo As String
    ' 船名(Chinese)
    Dim strVessleNameC As String
    ' 国家编码
    Dim strCountryNo As String
    ' 船代
    Dim strCarrier As String
    ' 货物类型
    Dim strCargo As String
    ' 船舶说明
    Dim strVessleNote As String
    ' 船名(English)
    Dim strVessleNameE As String
    ' 助记符
    Dim strRemberCode As String
    ' 有效标识
    Dim lValidFlag As Integer
    ' 删除标志
    Dim lDeleteFlag As Integer
    ''' <summary>
    ''' Integer row key that LoadFromDB reads by and that GetUpdateSQL uses in its WHERE clause.
    ''' SaveToDB sets it from the insert id, CopyFromDB sets it to -1, and ClearData leaves it as it
    ''' is, so it starts at the Integer default of 0.
    ''' </summary>
    Dim lVessleNo As Integer
    ' Description
    Dim strNote As String
    Dim lSubLevel As Integer
    Dim strFatherNo As String
    '标准码
    Dim strStandarCode As String
    ' 国际海事组织注册编码
    Dim strIMOCode As String
    '船舶登记号
    Dim strCallCode As String
    ' 制单部门	
    Dim strSectionNo As String
    ' 制单科室
    Dim strDepartmentNo As String
    ' 制单日期
    Dim dtMakingDate As Date
    ' 制单制单
    Dim strMakingPersonNo As String
    ' 船只类型
    Dim strClassNo As String

    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' When the given service is not connected, this returns False and keeps whatever G_objService
    ''' already held. Every load, save and delete below calls through G_objService, so it must hold
    ''' a connected service before any of them runs.
    ''' </summary>
    Public Function SetService(objSvc As CalvoBex.SysServer) As Boolean
        If (objSvc.DB_IsConnect() = True) Then
            G_objService = objSvc
            Return True
        End If

        Return False
    End Function

    '--------------------------------------------
    ' Get/Let 属性过程
    '------------------------------------------

    ' 对象状态
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(lStatus As CalvoBex.SysConst.SysObjStatusConstants)
            ' Writes the status directly, without ChangeObjStatus's rules. A caller can force
            ' Changed to make SaveToDB issue an update, or New to make it insert the current
            ' fields again.
            If (lObjStatus = lStatus) Then
                Exit Property
            End If
            lObjStatus = lStatus
        End Set
    End Property

    ' 最后操作的错误信息
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    ' 船名
    Public Property VessleNo() As String
        Get
            VessleNo = strVessleNo
        End Get
        Set(value As String)
            ' Unlike the other setters, this does not call ChangeObjStatus. On a loaded object,
            ' changing only VessleNo leaves the status at DBLoaded, so SaveToDB writes nothing.
            ' GetUpdateSQL also never sets this column.
            strVessleNo = value
        End Set
    End Property

    ' 船名(Chinese)
    Public Property VessleNameC() As String
        Get
            VessleNameC = strVessleNameC
        End Get
        Set(strValue As String)
            ' Assigning the same value exits early, so re-applying unchanged form values does not
            ' flip a loaded object to Changed. Every setter below follows the same pattern.
            If (strVessleNameC = strValue) Then Exit Property
            strVessleNameC = strValue
            ChangeObjStatus()
        End Set
    End Property
    ' 国家编码
    Public Property CountryNo() As String
        Get
            CountryNo = strCountryNo
        End Get
        Set(strValue As String)
            If (strCountryNo = strValue) Then Exit Property
            strCountryNo = strValue
            ChangeObjStatus()
        End Set
    End Property
    ' 船代
    Public Property Carrier() As String
        Get
            Carrier = strCarrier
        End Get
        Set(strValue As String)
            If (strCarrier = strValue) Then Exit Property
            strCarrier = strValue
            ChangeObjStatus()
        End Set
    End Property
    ' 货物类型
    Public Property Cargo() As String
        Get
            Cargo = strCargo
        End Get
        Set(strValue As String)
            If (strCargo = strValue) Then Exit Property
            strCargo = strValue
            ChangeObjStatus()
        End Set
    End Property
    ' 船舶说明
    Public Property VessleNote() As String
        Get
            VessleNote = strVessleNote
        End Get
        Set(strValue As String)
            If (strVessleNote = strValue) Then Exit Property
            strVessleNote = strValue
            ChangeObjStatus()
        End Set
    End Property
    ' 船名(English)
    Public Property VessleNameE() As String
        Get
            VessleNameE = strVessleNameE
        End Get
        Set(strValue As String)
            If (strVessleNameE = strValue) Then Exit Property
            strVessleNameE = strValue
            ChangeObjStatus()
        End Set
    End Property
    ' 助记符
    Public Property RemberCode() As String
        Get
            RemberCode = strRemberCode
        End Get
        Set(strValue As String)
            If (strRemberCode = strValue) Then Exit Property
            strRemberCode = strValue
            ChangeObjStatus()
        End Set
    End Property
    ' 有效标识
    Public Property ValidFlag() As Integer
        Get
            ValidFlag = lValidFlag
        End Get
        Set(lValue As Integer)
            If (lValidFlag = lValue) Then Exit Property
            lValidFlag = lValue
            ChangeObjStatus()
        End Set
    End Property
    ' 删除标志
    Public Property DeleteFlag() As Integer
        Get
            DeleteFlag = lDeleteFlag
        End Get
        Set(lValue As Integer)
            If (lDeleteFlag = lValue) Then Exit Property
            lDeleteFlag = lValue
            ChangeObjStatus()
        End Set
    End Property
    ' Description
    Public Property Note() As String
        Get
            Note = strNote
        End Get
        Set(strValue As String)
            If (strNote = strValue) Then Exit Property
            strNote = strValue
            ChangeObjStatus()
        End Set
    End Property
    Public Property SubLevel() As Integer
        Get
            SubLevel = lSubLevel
        End Get
        Set(lValue As Integer)
            If (lSubLevel = lValue) Then Exit Property
            lSubLevel = lValue

            ChangeObjStatus()
        End Set
    End Property
    Public Property FatherNo() As String
        Get
            FatherNo = strFatherNo
        End Get
        Set(strValue As String)
            If (strFatherNo = strValue) Then Exit Property
            strFatherNo = strValue

            ChangeObjStatus()
        End Set
    End Property
    '标准码
    Public Property StandarCode() As String
        Get
            StandarCode = strStandarCode
        End Get
        Set(strValue As String)
            If (strStandarCode = strValue) Then Exit Property
            strStandarCode = strValue
            ChangeObjStatus()
        End Set
    End Property
    ' 国际海事组织注册编码
    Public Property IMOCode() As String
        Get
            IMOCode = strIMOCode
        End Get
        Set(strValue As String)
            If (strIMOCode = strValue) Then Exit Property
            strIMOCode = strValue
            ChangeObjStatus()
        End Set
    End Property
    '船舶登记号
    Public Property CallCode() As String
        Get
            CallCode = strCallCode
        End Get
        Set(strValue As String)
            If (strCallCode = strValue) Then Exit Property
            strCallCode = strValue

            ChangeObjStatus()
        End Set
    End Property
    ' 制单日期
    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(dtValue As Date)
            If (dtMakingDate = dtValue) Then Exit Property
            ' Years before 1900 are silently ignored and the old value stays. Assigning an
            ' uninitialised Date, whose year is 1, therefore changes nothing. The 1900-01-01
            ' default from ClearData passes this check.
            If (Year(dtValue) < 1900) Then Exit Property
            dtMakingDate = dtValue
            ChangeObjStatus()
        End Set
    End Property
    ' 制单部门	
    Public Property DepartmentNo() As String
        Get
            DepartmentNo = strDepartmentNo
        End Get
        Set(strValue As String)
            If (strDepartmentNo = strValue) Then Exit Property
            strDepartmentNo = strValue
            ChangeObjStatus()
        End Set
    End Property
    ' 制单科室
    Public Property SectionNo() As String
        Get
            SectionNo = strSectionNo
        End Get
        Set(strValue As String)
            If (strSectionNo = strValue) Then Exit Property
            strSectionNo = strValue
            ChangeObjStatus()
        End Set
    End Property
    ' 制单制单
    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(strValue As String)
            If (strMakingPersonNo = strValue) Then Exit Property
            strMakingPersonNo = strValue
            ChangeObjStatus()
        End Set
    End Property
    ' 船只类型
    Public Property ClassNo() As String
        Get
            ClassNo = strClassNo
        End Get
        Set(strValue As String)
            If (strClassNo = strValue) Then Exit Property
            strClassNo = strValue
            ChangeObjStatus()
        End Set
    End Property

    '-------------------------------------------------
    ' 公共 函数
    '-----------------------------------
    ' 从数据库中读取对象信息
    Public Function LoadFromDB(Optional lKey As Integer = -1) As Boolean
        ' On Error GoTo L1
        ' 检查 对象的属性
        ' 参数
        If (lKey < 0) Then
            ' The default argument of -1 means "reload the current key". Because lVessleNo starts
            ' at 0, a fresh object calling LoadFromDB() queries key 0. After a copy the key is -1,
            ' so the next check returns False.
            lKey = lVessleNo
        End If

        If (lKey < 0) Then
            ' This early exit neither sets ErrorMessage nor clears the fields, unlike the failure
            ' path at L1.
            Return False
        End If
        LoadFromDB = False
        If (G_objService.DB_IsConnect()) Then
            If (LoadDataFromDB(lKey)) Then
                lVessleNo = lKey
                LoadFromDB = True
            Else
                ' LoadDataFromDB sets no message when no row matches, so the text appended at L1
                ' follows whatever the previous failure left.
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' 移型对象的状态
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusDBLoaded
        Exit Function
L1:
        ' A failed load leaves the object as a blank New record, which SaveToDB would insert.
        ' lVessleNo keeps the value it had before the call.
        ClearData()
        strErrorMsg = strErrorMsg + ErrorToString()
        LoadFromDB = False
    End Function

    '-----------------------------------
    ' 拷贝一个实例对象
    '备忘：主要用于复本的创建
    Public Function CopyFromDB(Optional lKey As Integer = -1) As Boolean
        ' Makes this object a copy of record lKey, which SaveToDB then inserts as a new row. When
        ' that key is already loaded, the fields in memory are reused with no database read; the
        ' key is set to -1 and the status flips to New on both paths.
        If (lKey < 0) Then
            ' Example: after LoadFromDB(7) succeeds, CopyFromDB() takes 7 from lVessleNo. It
            ' matches the loaded key, so no read happens, the key becomes -1, the status becomes
            ' New, and the next SaveToDB inserts a duplicate of row 7.
            lKey = lVessleNo
        End If

        ' 检查 对象的属性
        If (lKey < 0) Then
            CopyFromDB = False
            Exit Function
        End If

        ' 检查当前对象是否已经处于载入的状态
        If ((lKey = lVessleNo) And (lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusDBLoaded)) Then
            ' 移型对象的状态
            lVessleNo = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
            CopyFromDB = True
        Else
            ' For a different key, or an object that is not in DBLoaded state, the copy reads
            ' through LoadFromDB. If that read fails, the object is already cleared and the result
            ' is False.
            If (LoadFromDB(lKey) = True) Then
                lVessleNo = -1

                ' 移型对象的状态
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
                CopyFromDB = True
            Else
                CopyFromDB = False
            End If
        End If
    End Function

    ' 将对象信息保存到数据库的一条记录
    Public Function SaveToDB() As Boolean
        ' On Error GoTo L1
        If (G_objService.DB_IsConnect() = True) Then
            Dim strSQL As String

            Select Case (lObjStatus)
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
                    ' A New record with an empty class code takes service parameter 106 before the
                    ' insert is built. The default therefore reaches the database, and it stays in
                    ' strClassNo afterwards.
                    If (strClassNo.Length = 0) Then
                        strClassNo = G_objService.LG_GetParaStr(106)
                    End If

                    strSQL = GetInsertSQL()
                    ' The id returned for the inserted row becomes the integer key used by later
                    ' updates and loads. On a result of 0 or less, the status stays New, so
                    ' calling SaveToDB again tries the insert again.
                    lVessleNo = G_objService.DB_GetInsertID(strSQL, False)
                    If (lVessleNo > 0) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusDBLoaded
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusChanged
                    ' The UPDATE matches on lVessleNo. It relies on the key left by LoadFromDB, or
                    ' by an earlier insert in SaveToDB.
                    strSQL = GetUpdateSQL()
                    If (G_objService.DB_ExecUpdateSQL(strSQL, False) = True) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusDBLoaded
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' A loaded object with no setter changes counts as saved, and no SQL is sent.
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusDBLoaded
                    SaveToDB = True
                ' Reached for the Deleted status and for any other value forced in through the
                ' ObjStatus property.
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
        strErrorMsg = strErrorMsg + ErrorToString()
        SaveToDB = False
    End Function

    Public Function Delete(strKey As String) As Boolean
        ' On Error GoTo L1
        If Len(strKey) = 0 Then
            ' In VB.NET the parameter is passed by value, so falling back to the record's own
            ' VessleNo does not change the caller's variable.
            strKey = strVessleNo
        End If

        If Len(strKey) = 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            ' 异常中止!
            Exit Function
        End If

        Delete = False
        Dim strSQL As String

        If (G_objService.DB_IsConnect() = True) Then
            ' The match is on the quoted string column, escaped through SB_FormatSQLString. Load
            ' and update instead match VessleNo against the unquoted integer key.
            strSQL = "Delete From MTVessle Where VessleNo='" & G_objService.SB_FormatSQLString(strKey) & "'"
            If (G_objService.DB_ExecUpdateSQL(strSQL, False) = True) Then
                ' This Deleted status lasts only until ClearData below, which resets the object to
                ' New with empty fields. After a successful delete, ObjStatus reads New.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusDeleted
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

        '清除对象的属性, 否则载入时检查会失效
        ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg + ErrorToString()
        Delete = False
    End Function

    '把数据库中的数据输出到模块中
    Private Function LoadDataFromDB(lKey As Integer) As Boolean
        ' On Error GoTo L0
        Dim rsFriends As ADODB.Recordset = G_objService.DB_ExecSelectSQL("Select * From MTVessle Where VessleNo = " & CStr(lKey), False)

        ' If no row matches the key, the recordset is closed and False is returned. The caller
        ' then clears the fields and records the error.
        If (rsFriends.EOF = True) Then
            LoadDataFromDB = False
            rsFriends.Close()
            Exit Function
        End If

        ' Only the first returned row is copied. This method sets neither lVessleNo nor the
        ' status; LoadFromDB does both after it returns True.
        LoadDataFromDB = True
        ' 船名
        strVessleNo = G_objService.SB_MyTrim(rsFriends.Fields("VessleNo").Value)
        ' 船名(Chinese)
        strVessleNameC = G_objService.SB_MyTrim(rsFriends.Fields("VessleNameC").Value)
        ' 国家编码
        strCountryNo = G_objService.SB_MyTrim(rsFriends.Fields("CountryNo").Value)
        ' 船代
        strCarrier = G_objService.SB_MyTrim(rsFriends.Fields("Carrier").Value)
        ' 货物类型
        strCargo = G_objService.SB_MyTrim(rsFriends.Fields("Cargo").Value)
        ' 船舶说明
        strVessleNote = G_objService.SB_MyTrim(rsFriends.Fields("VessleNote").Value)
        ' 船名(English)
        strVessleNameE = G_objService.SB_MyTrim(rsFriends.Fields("VessleNameE").Value)
        ' 助记符
        strRemberCode = G_objService.SB_MyTrim(rsFriends.Fields("RemberCode").Value)
        ' 有效标识
        lValidFlag = CInt(G_objService.SB_MyVal(rsFriends.Fields("ValidFlag").Value))
        ' 删除标志
        lDeleteFlag = CInt(G_objService.SB_MyVal(rsFriends.Fields("DeleteFlag").Value))
        ' Description
        strNote = G_objService.SB_MyTrim(rsFriends.Fields("Note").Value)
        ' Numeric columns go through SB_MyVal and then CInt. A value outside the Integer range
        ' raises an overflow that is not caught here.
        lSubLevel = CInt(G_objService.SB_MyVal(rsFriends.Fields("SubLevel").Value))
        strFatherNo = G_objService.SB_MyTrim(rsFriends.Fields("FatherNo").Value)
        '标准码
        strStandarCode = G_objService.SB_MyTrim(rsFriends.Fields("StandarCode").Value)
        ' 国际海事组织注册编码
        strIMOCode = G_objService.SB_MyTrim(rsFriends.Fields("IMOCode").Value)
        '船舶登记号
        strCallCode = G_objService.SB_MyTrim(rsFriends.Fields("CallCode").Value)
        ' 制单部门	
        strSectionNo = G_objService.SB_MyTrim(rsFriends.Fields("SectionNo").Value)
        ' 制单科室
        strDepartmentNo = G_objService.SB_MyTrim(rsFriends.Fields("DepartmentNo").Value)
        ' 制单日期
        dtMakingDate = G_objService.DB_MyDate(rsFriends.Fields("MakingDate").Value)
        ' 制单制单
        strMakingPersonNo = G_objService.SB_MyTrim(rsFriends.Fields("MakingPersonNo").Value)
        ' 船只类型
        strClassNo = G_objService.SB_MyTrim(rsFriends.Fields("ClassNo").Value)
        rsFriends.Close()
        Exit Function

L0:
        strErrorMsg = strErrorMsg + ErrorToString()
    End Function

    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        ' Builds one SET list of every column except VessleNo. Text values are quoted after
        ' SB_FormatSQLString, and numbers are not quoted. For example, lValidFlag 1 and strNote
        ' "a" give "ValidFlag=1," and "Note='a',".
        strSQL = "Update MTVessle Set "

        ' 船名(Chinese)
        strSQL = strSQL & "VessleNameC='" & G_objService.SB_FormatSQLString(strVessleNameC) & "',"
        ' 国家编码
        strSQL = strSQL & "CountryNo='" & G_objService.SB_FormatSQLString(strCountryNo) & "',"
        ' 船代
        strSQL = strSQL & "Carrier='" & G_objService.SB_FormatSQLString(strCarrier) & "',"
        ' 货物类型
        strSQL = strSQL & "Cargo='" & G_objService.SB_FormatSQLString(strCargo) & "',"
        ' 船舶说明
        strSQL = strSQL & "VessleNote='" & G_objService.SB_FormatSQLString(strVessleNote) & "',"
        ' 船名(English)
        strSQL = strSQL & "VessleNameE='" & G_objService.SB_FormatSQLString(strVessleNameE) & "',"
        ' 助记符
        strSQL = strSQL & "RemberCode='" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        ' 有效标识
        strSQL = strSQL & "ValidFlag=" & CStr(lValidFlag) & ","
        ' 删除标志
        strSQL = strSQL & "DeleteFlag=" & CStr(lDeleteFlag) & ","
        ' Description
        strSQL = strSQL & "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL = strSQL & "SubLevel=" & CStr(lSubLevel) & ","
        strSQL = strSQL & "FatherNo='" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        '标准码
        strSQL = strSQL & "StandarCode='" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        ' 国际海事组织注册编码
        strSQL = strSQL & "IMOCode='" & G_objService.SB_FormatSQLString(strIMOCode) & "',"
        '船舶登记号
        strSQL = strSQL & "CallCode='" & G_objService.SB_FormatSQLString(strCallCode) & "',"
        ' 制单部门	
        strSQL = strSQL & "SectionNo='" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        ' 制单科室
        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        ' 制单日期
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        ' 船只类型
        strSQL = strSQL & "ClassNo='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        ' 制单制单
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "'"

        ' With lVessleNo = 12, the statement ends in " Where VessleNo=12". With the -1 left by a
        ' copy, no row would match, which is why a copied object is New rather than Changed.
        strSQL = strSQL & " Where VessleNo=" & CStr(lVessleNo)
        GetUpdateSQL = strSQL
    End Function

    Private Function GetInsertSQL() As String
        Dim strSQL As String
        ' The column list and the Values list are built separately and must stay in the same
        ' order, one entry for one entry. ClassNo sits before SectionNo here, unlike in the
        ' UPDATE.
        strSQL = "Insert Into MTVessle ("
        ' 船名
        strSQL = strSQL + "VessleNO,"
        ' 船名(Chinese)
        strSQL = strSQL + "VessleNameC,"
        ' 国家编码
        strSQL = strSQL + "CountryNo,"
        ' 船代
        strSQL = strSQL + "Carrier,"
        ' 货物类型
        strSQL = strSQL + "Cargo,"
        ' 船舶说明
        strSQL = strSQL + "VessleNote,"
        ' 船名(English)
        strSQL = strSQL + "VessleNameE,"
        ' 助记符
        strSQL = strSQL + "RemberCode,"
        ' 有效标识
        strSQL = strSQL + "ValidFlag,"
        ' 删除标志
        strSQL = strSQL + "DeleteFlag,"
        ' Description
        strSQL = strSQL + "Note,"
        strSQL = strSQL + "SubLevel,"
        strSQL = strSQL + "FatherNo,"
        '标准码
        strSQL = strSQL + "StandarCode,"
        ' 国际海事组织注册编码
        strSQL = strSQL + "IMOCode,"
        '船舶登记号
        strSQL = strSQL + "CallCode,"
        ' 船只类型
        strSQL = strSQL + "ClassNo,"
        ' 制单部门	
        strSQL = strSQL + "SectionNo,"
        ' 制单科室
        strSQL = strSQL + "DepartmentNo,"
        ' 制单日期
        strSQL = strSQL + "MakingDate,"
        ' 制单制单
        strSQL = strSQL + "MakingPersonNo"

        ' Each value below pairs with the column at the same position above. The date is formatted
        ' as text in "yyyy-MM-dd HH:mm:ss" inside quotes, as in the UPDATE.
        strSQL = strSQL + ") Values("
        ' 船名
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVessleNo) & "',"
        ' 船名(Chinese)
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVessleNameC) & "',"
        ' 国家编码
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCountryNo) & "',"
        ' 船代
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCarrier) & "',"
        ' 货物类型
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCargo) & "',"
        ' 船舶说明
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVessleNote) & "',"
        ' 船名(English)
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVessleNameE) & "',"
        ' 助记符
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        ' 有效标识
        strSQL = strSQL & CStr(lValidFlag) & ","
        ' 删除标志
        strSQL = strSQL & CStr(lDeleteFlag) & ","
        ' Description
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL = strSQL & CStr(lSubLevel) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        '标准码
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        ' 国际海事组织注册编码
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strIMOCode) & "',"
        '船舶登记号
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCallCode) & "',"
        ' 船只类型
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        ' 制单部门	
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        ' 制单科室
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        ' 制单日期
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        ' 制单制单
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "'"

        strSQL = strSQL + ")"
        GetInsertSQL = strSQL
    End Function

    ' *****************************************************
    '函数名称：ClearData
    '输入参数：
    '输出参数：
    '功能描述：在新建对象之前，清除对象之前的数据
    Public Sub ClearData(Optional bCopy As Boolean = False)
        ' 对象状态
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
        ' 船名
        strVessleNo = ""
        ' 船名(Chinese)
        strVessleNameC = ""
        ' 国家编码
        strCountryNo = ""
        ' 船代
        strCarrier = ""
        ' 货物类型
        strCargo = ""
        ' 船舶说明
        strVessleNote = ""
        ' 船名(English)
        strVessleNameE = ""
        ' 助记符
        strRemberCode = ""
        ' 有效标识
        lValidFlag = 0
        ' 删除标志
        lDeleteFlag = 0
        ' Description
        strNote = ""
        lSubLevel = 0
        strFatherNo = ""
        '标准码
        strStandarCode = ""
        ' 国际海事组织注册编码
        strIMOCode = ""
        '船舶登记号
        strCallCode = ""
        ' 制单部门	
        strSectionNo = ""
        ' 制单科室
        strDepartmentNo = ""
        ' 制单制单
        strMakingPersonNo = ""
        ' The string is converted implicitly to a Date. Its year, 1900, is the lowest that the
        ' MakingDate setter accepts, so assigning it back through the property is not ignored.
        dtMakingDate = "1900-01-01"
        '船只类型
        strClassNo = ""
    End Sub

    Private Sub SetDefaultNew()
        ' The constructor comes here, so every new instance starts in New status with empty text
        ' fields, zero flags, the 1900 making date and lVessleNo at 0.
        ClearData()
    End Sub

    ''' <summary>
    ''' Only DBLoaded becomes Changed. New stays New, so edits before the first save still lead to
    ''' an insert. Changed and Deleted stay as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        ' 设置当前对象的状态
        Select Case (lObjStatus)
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusChanged
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusDBLoaded
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusChanged
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusDeleted
        End Select
    End Sub
End Class
