' Holds one row of the MTAccident table and moves it to and from the database through the service
' object that SetService stores in G_objService. A status field drives saving. The constructor and
' ClearData start the object as New, and LoadFromDB marks it Normal. Any data setter other than
' AccidentNo that changes a value turns Normal into Modify. SaveToDB picks Insert, Update or
' nothing from that status and then sets it back to Normal. CopyFromDB loads a row and turns it
' back into an unnumbered New object, so saving it creates a second row; load, save and delete all
' go through G_objService.
Imports AWConManage
Imports CalvoBex.SysBaseCargo
Imports CalvoBex
Imports ADODB

Public Class MTAccident
    Inherits SysBaseCargo
    ''' <summary>
    ''' Lifecycle state that SaveToDB reads to choose Insert, Update or no SQL; the data setters,
    ''' LoadFromDB, CopyFromDB, SaveToDB, Delete and ClearData all change it.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Error text for failing calls; the failure paths append to it and no method here resets it,
    ''' so a caller that reuses the object should clear ErrorMessage first or messages pile up.
    ''' </summary>
    Private strErrorMsg As String

    Private strAccidentNo As String  '事故编号
    Private strAcdNameC As String    '事故中文名
    Private strAcdNameE As String    '事故英文名
    Private strRemberCode As String  '记忆码
    Private lValidFlag As Integer    '有效标志
    Private lDeleteFlag As Integer   '删除标志
    Private strClassNo As String     '类别代码
    Private lSubLevel As Integer     '属性代码长度
    Private strStandarCode As String '标准内码
    Private strFatherNo As String    '父代码
    Private strNote As String        '备注
    Private strMakingPersonNo As String '建立人代码
    Private dtMakingdate As Date     '建立日期
    Private strSectionNo As String   '部门代码
    Private strDepartmentNo As String '组织代码
    Private cAcdSysPoint As Decimal  '锁定分
    Private lAccidentType As Integer '事故性质


    Public Sub New()
        MyBase.New()
        ' A new object therefore starts as New with empty fields and Makingdate 1900-01-01.
        SetDefaultNew()
    End Sub

    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        ' The service is kept only when it reports a live connection; on False the previous
        ' G_objService stays in place.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    ' 数据对象状态类
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get

        Set(ByVal lStatus As SysConst.SysObjStatusConstants)
            ' Setting the status here skips ChangeObjStatus, so a caller can force Modify to make
            ' SaveToDB run an Update, or Normal to make it send nothing.
            If lObjStatus <> lStatus Then
                lObjStatus = lStatus
            End If
        End Set
    End Property

    ' 数据对象错误状态类
    Public Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get

        Set(ByVal strMessage As String)
            strErrorMsg = strMessage
        End Set
    End Property
     '事故编号
    Public Property AccidentNo() As String
        Get
            AccidentNo = strAccidentNo
        End Get

        Set(ByVal Value As String)
            ' Unlike the other data setters this one never calls ChangeObjStatus. GetUpdateSQL
            ' uses this value in its Where clause, so a new number on a modified object makes the
            ' save target that number rather than the row that was loaded. A number set on a New
            ' object is kept instead of being generated.
            strAccidentNo = Value
        End Set
    End Property

    Public Property AcdNameC() As String
        Get
            AcdNameC = strAcdNameC
        End Get

        Set(ByVal strValue As String)
            ' Every data setter below follows this pattern: it assigns and calls ChangeObjStatus
            ' only when the value differs, so setting the same value leaves a Normal object Normal
            ' and SaveToDB sends nothing.
            If strAcdNameC <> strValue Then
                strAcdNameC = strValue
                ChangeObjStatus()

            End If
        End Set
    End Property

    Public Property AcdNameE() As String
        Get
            AcdNameE = strAcdNameE
        End Get

        Set(ByVal strValue As String)
            If strAcdNameE <> strValue Then
                strAcdNameE = strValue
                ChangeObjStatus()

            End If
        End Set
    End Property

    Public Property RemberCode() As String
        Get
            RemberCode = strRemberCode
        End Get

        Set(ByVal strValue As String)
            If strRemberCode <> strValue Then
                strRemberCode = strValue
                ChangeObjStatus()

            End If
        End Set
    End Property

    Public Property ValidFlag() As Integer
        Get
            ValidFlag = lValidFlag
        End Get

        Set(ByVal lValue As Integer)
            If lValidFlag <> lValue Then
                lValidFlag = lValue
                ChangeObjStatus()

            End If
        End Set
    End Property

    Public Property DeleteFlag() As Integer
        Get
            DeleteFlag = lDeleteFlag
        End Get

        Set(ByVal lValue As Integer)
            If lDeleteFlag <> lValue Then
                lDeleteFlag = lValue
                ChangeObjStatus()

            End If
        End Set
    End Property

    Public Property ClassNo() As String
        Get
            ClassNo = strClassNo
        End Get

        Set(ByVal strValue As String)
            If strClassNo <> strValue Then
                strClassNo = strValue
                ChangeObjStatus()

            End If
        End Set
    End Property

    Public Property SubLevel() As Integer
        Get
            SubLevel = lSubLevel
        End Get

        Set(ByVal lValue As Integer)
            If lSubLevel <> lValue Then
                lSubLevel = lValue
                ChangeObjStatus()

            End If
        End Set
    End Property

    Public Property StandarCode() As String
        Get
            StandarCode = strStandarCode
        End Get

        Set(ByVal strValue As String)
            If strStandarCode <> strValue Then
                strStandarCode = strValue
                ChangeObjStatus()

            End If
        End Set
    End Property

    Public Property FatherNo() As String
        Get
            FatherNo = strFatherNo
        End Get

        Set(ByVal strValue As String)
            If strFatherNo <> strValue Then
                strFatherNo = strValue
                ChangeObjStatus()

            End If
        End Set
    End Property

    Public Property Note() As String
        Get
            Note = strNote
        End Get

        Set(ByVal strValue As String)
            If strNote <> strValue Then
                strNote = strValue
                ChangeObjStatus()

            End If
        End Set
    End Property

    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get

        Set(ByVal strValue As String)
            If strMakingPersonNo <> strValue Then
                strMakingPersonNo = strValue
                ChangeObjStatus()

            End If
        End Set
    End Property

    Public Property Makingdate() As Date
        Get
            Makingdate = dtMakingdate
        End Get

        Set(ByVal dtValue As Date)
            If dtMakingdate <> dtValue Then
                dtMakingdate = dtValue
                ChangeObjStatus()

            End If
        End Set
    End Property

    Public Property SectionNo() As String
        Get
            SectionNo = strSectionNo
        End Get

        Set(ByVal strValue As String)
            If strSectionNo <> strValue Then
                strSectionNo = strValue
                ChangeObjStatus()

            End If
        End Set
    End Property

    Public Property DepartmentNo() As String
        Get
            DepartmentNo = strDepartmentNo
        End Get

        Set(ByVal strValue As String)
            If strDepartmentNo <> strValue Then
                strDepartmentNo = strValue
                ChangeObjStatus()

            End If
        End Set
    End Property

    Public Property AcdSysPoint() As Decimal
        Get
            AcdSysPoint = cAcdSysPoint
        End Get

        Set(ByVal cValue As Decimal)
            If cAcdSysPoint <> cValue Then
                cAcdSysPoint = cValue
                ChangeObjStatus()

            End If
        End Set
    End Property

    Public Property AccidentType() As Integer
        Get
            AccidentType = lAccidentType
        End Get

        Set(ByVal lValue As Integer)
            If lAccidentType <> lValue Then
                lAccidentType = lValue
                ChangeObjStatus()

            End If
        End Set
    End Property

    '-----------------------------------------------------------
    '从数据库装入数据
    '参数说明：lKey--- 如果这个参数为空，则用AccidentNo
    Public Function LoadFromDB(Optional ByVal lKey As String = "") As Boolean
        Dim bReturn As Boolean

        On Error GoTo L1
        ' An empty argument falls back to the current AccidentNo; if that is empty too, the
        ' function returns False at once without clearing data or setting ErrorMessage.
        If lKey = "" Then
            lKey = strAccidentNo
        End If
        If lKey = "" Then
            Exit Function
        End If

        bReturn = False
        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB writes the fields directly and bypasses the setters, so loading never
            ' turns the status into Modify.
            If LoadDataFromDB(lKey) Then
                ' The key as passed is kept as AccidentNo, overwriting the trimmed value read from
                ' the row.
                strAccidentNo = lKey
                bReturn = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Reached only after a successful read; a loaded object starts Normal so that only later
        ' edits cause an Update.
        lObjStatus = SysConst.SysObjStatusConstants.Status_Normal
        LoadFromDB = bReturn
        Exit Function
L1:
        ' Any failure (no row, no connection or a runtime error) empties the fields and leaves the
        ' object New, so a failed load never keeps values from an earlier row.
        ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function
    '-----------------------------------------------------------
    '拷贝模式：装入数据
    '
    '参数说明：lKey--- 如果这个参数为空，则用AccidentNo
    Public Function CopyFromDB(Optional ByVal lKey As String = "") As Boolean
        If lKey = "" Then
            lKey = strAccidentNo
        End If
        If lKey = "" Then
            CopyFromDB = False
            Exit Function
        End If
        ' The same key is already loaded and unchanged, so it switches to New without reading
        ' again; as on the reload path, AccidentNo is cleared for SaveToDB to number the copy.
        If lKey = strAccidentNo And lObjStatus = SysConst.SysObjStatusConstants.Status_Normal Then
            strAccidentNo = ""
            lObjStatus = SysConst.SysObjStatusConstants.Status_New
            CopyFromDB = True
            Exit Function
        End If
        ' On failure LoadFromDB has already cleared the fields and appended to ErrorMessage, so
        ' nothing else is reset here.
        If LoadFromDB(lKey) Then
            ' All loaded values except the number are kept; the next SaveToDB inserts them as a
            ' new row numbered by SB_GetNextIndex.
            strAccidentNo = ""
            lObjStatus = SysConst.SysObjStatusConstants.Status_New
            CopyFromDB = True
            Exit Function
        Else
            CopyFromDB = False
        End If
    End Function
    '-----------------------------------------------------------
    '存入数据库
    '修改对象的状态
    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        If G_objService.DB_IsConnect Then
            ' Example: after LoadFromDB and a change to AcdNameC the status is Modify and one
            ' Update runs; with no change the status stays Normal and True comes back with no SQL
            ' sent.
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.Status_New
                    ' The duplicate check runs before numbering, so with a blank AccidentNo it
                    ' looks for a row whose number is empty; a caller-supplied number that already
                    ' exists stops the insert.
                    If CheckKeyExist(strAccidentNo) Then
                        SaveToDB = False
                        strErrorMsg = "保存失败: 当前编号的记录已经存在!"
                        Exit Function
                    End If
                    If strAccidentNo.Length = 0 Then
                        ' Only a blank number is generated; the service is asked for the next
                        ' AccidentNo of MTAccident, with "0001" as the last argument.
                        strAccidentNo = G_objService.SB_GetNextIndex("MTAccident", "AccidentNo", "", "0001")
                    End If

                    Dim sSql As String = GetInsertSQL()
                    ' If the insert fails, the generated number stays in AccidentNo and the status
                    ' stays New, so a retry reuses that number.
                    If Not G_objService.DB_ExecUpdateSQL(sSql, False) Then strErrorMsg = "新增数据错误!" : GoTo L1
                    lObjStatus = SysConst.SysObjStatusConstants.Status_Normal
                    SaveToDB = True
                Case SysConst.SysObjStatusConstants.Status_Modify
                    Dim sSql As String = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(sSql, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.Status_Normal
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' Nothing has changed since the load or the last save, so no SQL is sent.
                Case SysConst.SysObjStatusConstants.Status_Normal
                    SaveToDB = True
                ' Any other status, such as Delete set through ObjStatus, is refused with an
                ' error.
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
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    '删除
    '如果lKey字符串为空--删除当前对象
    Public Function Delete(Optional ByVal lKey As String = "") As Boolean
        Dim sSql As String

        On Error GoTo L1
        ' Uses the same fallback as LoadFromDB: an empty argument means the current AccidentNo,
        ' and if both are empty the call fails with a prompt message.
        If lKey = "" Then
            lKey = strAccidentNo
        End If
        If lKey = "" Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect Then
            sSql = "Delete From MTAccident Where AccidentNo= '" & G_objService.SB_FormatSQLString(lKey) & "'"
            If G_objService.DB_ExecUpdateSQL(sSql, False) Then
                ' The status becomes New, not Delete. ClearData below empties the object even when
                ' lKey named a different row than the one held, so afterwards the object is ready
                ' to take a new record.
                lObjStatus = SysConst.SysObjStatusConstants.Status_New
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
        ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    '从数据库中装入纪录内容
    '如果没有找到，则返回假
    Private Function LoadDataFromDB(ByVal lKey As String) As Boolean

        Dim rsTemp As Recordset
        Dim sSql As String

        On Error GoTo L0
        ' Columns are read by name, so the names here must match the table and the lists in
        ' GetInsertSQL and GetUpdateSQL.
        sSql = "Select * From MTAccident Where AccidentNo = '" & G_objService.SB_FormatSQLString(lKey) & "'"
        rsTemp = G_objService.DB_ExecSelectSQL(sSql, False)
        ' A missing row gives a plain False with no error message; LoadFromDB then clears the
        ' object.
        If rsTemp.EOF Then
            LoadDataFromDB = False
            rsTemp.Close()
            Exit Function
        End If
        LoadDataFromDB = True
        ' Text columns go through SB_MyTrim, integer columns through SB_MyVal and the date through
        ' DB_MyDate, and each result is stored straight into its field.
        strAccidentNo = G_objService.SB_MyTrim(rsTemp.Fields("AccidentNo").Value)
        strAcdNameC = G_objService.SB_MyTrim(rsTemp.Fields("AcdNameC").Value)
        strAcdNameE = G_objService.SB_MyTrim(rsTemp.Fields("AcdNameE").Value)
        strRemberCode = G_objService.SB_MyTrim(rsTemp.Fields("RemberCode").Value)
        lValidFlag = G_objService.SB_MyVal(rsTemp.Fields("ValidFlag").Value)
        lDeleteFlag = G_objService.SB_MyVal(rsTemp.Fields("DeleteFlag").Value)
        strClassNo = G_objService.SB_MyTrim(rsTemp.Fields("ClassNo").Value)
        lSubLevel = G_objService.SB_MyVal(rsTemp.Fields("SubLevel").Value)
        strStandarCode = G_objService.SB_MyTrim(rsTemp.Fields("StandarCode").Value)
        strFatherNo = G_objService.SB_MyTrim(rsTemp.Fields("FatherNo").Value)
        strNote = G_objService.SB_MyTrim(rsTemp.Fields("Note").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsTemp.Fields("MakingPersonNo").Value)
        dtMakingdate = G_objService.DB_MyDate(rsTemp.Fields("Makingdate").Value)
        strSectionNo = G_objService.SB_MyTrim(rsTemp.Fields("SectionNo").Value)
        strDepartmentNo = G_objService.SB_MyTrim(rsTemp.Fields("DepartmentNo").Value)
        ' AcdSysPoint is read with SB_MyVal and then converted with CDec to fit the Decimal field.
        cAcdSysPoint = CDec(G_objService.SB_MyVal(rsTemp.Fields("AcdSysPoint").Value))
        lAccidentType = G_objService.SB_MyVal(rsTemp.Fields("AccidentType").Value)

        rsTemp.Close()
        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
        ' After a runtime error the recordset may be unassigned or already closed, so it is closed
        ' only when it exists and its State has the adStateOpen bit.
        If Not rsTemp Is Nothing AndAlso (rsTemp.State And ObjectStateEnum.adStateOpen) <> 0 Then
            rsTemp.Close()
        End If
    End Function

    ''' <summary>
    ''' Builds one Update that writes every column except AccidentNo from the current fields, keyed
    ''' by strAccidentNo. Text values go through SB_FormatSQLString and are quoted, while numbers
    ''' are appended as they are.
    ''' </summary>
    Friend Function GetUpdateSQL() As String

        Dim strSql As String

        strSql = "Update MTAccident Set "

        strSql = strSql & "AcdNameC='" & G_objService.SB_FormatSQLString(strAcdNameC) & "',"
        strSql = strSql & "AcdNameE='" & G_objService.SB_FormatSQLString(strAcdNameE) & "',"
        strSql = strSql & "RemberCode='" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSql = strSql & "ValidFlag=" & lValidFlag & ","
        strSql = strSql & "DeleteFlag=" & lDeleteFlag & ","
        strSql = strSql & "ClassNo='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSql = strSql & "SubLevel=" & lSubLevel & ","
        strSql = strSql & "StandarCode='" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strSql = strSql & "FatherNo='" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSql = strSql & "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSql = strSql & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' Dates are written as quoted text in 24-hour yyyy-MM-dd HH:mm:ss form, so the cleared
        ' default becomes '1900-01-01 00:00:00'.
        strSql = strSql & "Makingdate='" & Format(dtMakingdate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "SectionNo='" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSql = strSql & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSql = strSql & "AcdSysPoint=" & cAcdSysPoint & ","
        ' The last column has no trailing comma before the Where clause; a column added after it
        ' must move the comma.
        strSql = strSql & "AccidentType=" & lAccidentType & ""
        strSql = strSql & " Where AccidentNo='" & G_objService.SB_FormatSQLString(strAccidentNo) & "'"

        GetUpdateSQL = strSql
    End Function

    ''' <summary>
    ''' Builds the Insert for a New object with all 17 columns. The column list and the Values list
    ''' are paired by position, so a column added or moved in one must be added or moved at the same
    ''' place in the other.
    ''' </summary>
    Friend Function GetInsertSQL() As String

        Dim strSql As String

        strSql = "Insert Into MTAccident ("
        strSql = strSql & "AccidentNo,"
        strSql = strSql & "AcdNameC,"
        strSql = strSql & "AcdNameE,"
        strSql = strSql & "RemberCode,"
        strSql = strSql & "ValidFlag,"
        strSql = strSql & "DeleteFlag,"
        strSql = strSql & "ClassNo,"
        strSql = strSql & "SubLevel,"
        strSql = strSql & "StandarCode,"
        strSql = strSql & "FatherNo,"
        strSql = strSql & "Note,"
        strSql = strSql & "MakingPersonNo,"
        strSql = strSql & "Makingdate,"
        strSql = strSql & "SectionNo,"
        strSql = strSql & "DepartmentNo,"
        strSql = strSql & "AcdSysPoint,"
        strSql = strSql & "AccidentType"
        strSql = strSql & ") Values("
        ' AccidentNo must already be set here; SaveToDB fills it in first when it is blank.
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strAccidentNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strAcdNameC) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strAcdNameE) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSql = strSql & lValidFlag & ","
        strSql = strSql & lDeleteFlag & ","
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSql = strSql & lSubLevel & ","
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSql = strSql & "'" & Format(dtMakingdate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSql = strSql & cAcdSysPoint & ","
        strSql = strSql & "" & lAccidentType & ""
        strSql = strSql & ")"

        GetInsertSQL = strSql
    End Function


    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Resetting always makes the object New, so the next SaveToDB inserts instead of updating.
        lObjStatus = SysConst.SysObjStatusConstants.Status_New

        strAccidentNo = "" 	 '事故编号
        strAcdNameC = "" 	 '事故中文名
        strAcdNameE = "" 	 '事故英文名
        strRemberCode = "" 	 '记忆码
        lValidFlag = 0 	 '有效标志
        lDeleteFlag = 0 	 '删除标志
        strClassNo = "" 	 '类别代码
        lSubLevel = 0 	 '属性代码长度
        strStandarCode = "" 	 '标准内码
        strFatherNo = "" 	 '父代码
        strNote = "" 	 '备注
        strMakingPersonNo = "" 	 '建立人代码
        ' Date is a value type, so a fixed early date stands for an unset creation date.
        dtMakingdate = CDate("1900-01-01") 	 '建立日期
        strSectionNo = "" 	 '部门代码
        strDepartmentNo = "" 	 '组织代码
        cAcdSysPoint = CDec(0) 	 '锁定分
        lAccidentType = 0 	 '事故性质

    End Sub

    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    ' 只有Normal状态才改为Modify状态,其他状态不再改变
    Private Sub ChangeObjStatus()
        ' A New object stays New so it is still inserted, and Delete is left unchanged so SaveToDB
        ' keeps refusing it.
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.Status_New
                Exit Sub
            Case SysConst.SysObjStatusConstants.Status_Modify
                Exit Sub
            Case SysConst.SysObjStatusConstants.Status_Normal
                lObjStatus = SysConst.SysObjStatusConstants.Status_Modify
            Case SysConst.SysObjStatusConstants.Status_Delete
                Exit Sub
        End Select
    End Sub
    '检查当前记录是否已经存在
    Private Function CheckKeyExist(ByVal strNo As String) As Boolean
        Dim rsCheck As Recordset

        ' Returns True when at least one row has this AccidentNo; only the New path of SaveToDB
        ' calls it, and with no handler of its own any query error falls to SaveToDB's L1.
        rsCheck = G_objService.DB_ExecSelectSQL("Select AccidentNo From MTAccident Where AccidentNo='" & G_objService.SB_FormatSQLString(strNo) & "'", False)
        If rsCheck.EOF Then
            CheckKeyExist = False
        Else
            CheckKeyExist = True
        End If
        rsCheck.Close()
    End Function
End Class
