' Maps one row of the TsMBLCode table onto an object that tracks whether it is new, unchanged or
' edited, and writes it back with SQL text built from its fields. Property setters move a loaded
' record from vOK to vModify through ChangeObjStatus, and SaveToDB then picks an insert or an
' update from that status. LoadFromDB, CopyFromDB and Delete key on CodeID, where -1 means no row.
' Every database call goes through G_objService, which SetService assigns only when it reports a
' connection. AddCode bulk-inserts a range of long codes, and UseIt marks a matching unused code
' as used directly in the table.
Imports CalvoBex
Imports CalvoBex.SysConst

Public Class TsMBLCode '商品企业码
    Inherits SysBaseCargo
    ''' <summary>
    ''' Lifecycle state read by SaveToDB: vAdd inserts, vModify updates, vOK writes nothing;
    ''' ClearData resets it to vAdd.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Failure paths append to this text and nothing here clears it, so messages from earlier
    ''' failed calls stay in front of newer ones.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Set to -1 by ClearData, so a fresh object has no key and LoadFromDB or Delete called without
    ''' an argument returns False.
    ''' </summary>
    Dim lCodeID As Integer '关键字
    Dim lCodeType As Integer '编码类型   0=长码 1=短码  2=批号
    Dim strMstCode As String '长编码  6组
    Dim strSubCode As String '短码8组
    Dim lUseFlag As Integer '使用标志
    Dim lStatusType As Integer '数据状态
    Dim dtMakingDate As Date '生成日期
    Dim strMakingPersonNo As String '生成人
    Dim dtUseDate As Date '使用日期
    Dim strUsePersonNo As String '使用人
    Dim strUseNote As String
    Dim strDepartmentNo As String '客户企业编号
    Dim strCarrierNo As String '运营商编号
    Dim strWareHouseNo As String '仓库号

    Public Sub New()
        MyBase.New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Leaves G_objService unchanged when the given service is not connected, so an earlier
    ''' assignment stays in effect.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    '----------------------------------------------------------------------------------------
    Public Property ObjStatus() As SysConst.SysObjStatusConstants '对象状态
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            ' Assigning the status directly does not touch any field, so setting vOK on an edited
            ' object makes SaveToDB skip the write.
            If lObjStatus = Value Then Return
            lObjStatus = Value
        End Set
    End Property


    Public ReadOnly Property ErrorMessage() As String  '错误消息ReadOnly属性
        Get
            Return strErrorMsg
        End Get
    End Property

    'Auto Increment Item 编号
    Public Property CodeID() As Integer
        Get
            Return Me.lCodeID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the other setters this does not mark the object modified; setting CodeID and
            ' then calling LoadFromDB() loads that key.
            Me.lCodeID = Value
        End Set
    End Property

    Public Property CodeType() As Integer '编码类型  0=长码 1=短码  2=批号 3=产品短码密码
        Get
            Return Me.lCodeType
        End Get
        Set(ByVal Value As Integer)
            ' The equality check keeps a loaded object in vOK when the same value is assigned
            ' again, so no needless update is written.
            If Me.lCodeType = Value Then Return
            Me.lCodeType = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property MstCode() As String '长编码  8组
        Get
            Return Me.strMstCode
        End Get
        Set(ByVal Value As String)
            If Me.strMstCode = Value Then Return
            Me.strMstCode = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property SubCode() As String '短码8组
        Get
            Return Me.strSubCode
        End Get
        Set(ByVal Value As String)
            If Me.strSubCode = Value Then Return
            Me.strSubCode = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property UseFlag() As Integer '使用标志
        Get
            Return Me.lUseFlag
        End Get
        Set(ByVal Value As Integer)
            If Me.lUseFlag = Value Then Return
            Me.lUseFlag = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property StatusType() As Integer '数据状态
        Get
            Return Me.lStatusType
        End Get
        Set(ByVal Value As Integer)
            If Me.lStatusType = Value Then Return
            Me.lStatusType = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property MakingDate() As Date '生成日期
        Get
            Return dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtMakingDate = Value Then Return
            dtMakingDate = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property MakingPersonNo() As String '生成人
        Get
            Return strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo = Value Then Return
            strMakingPersonNo = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property UseDate() As Date '使用日期
        Get
            Return dtUseDate
        End Get
        Set(ByVal Value As Date)
            If dtUseDate = Value Then Return
            dtUseDate = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property UsePersonNo() As String '使用人
        Get
            Return strUsePersonNo
        End Get
        Set(ByVal Value As String)
            If strUsePersonNo = Value Then Return
            strUsePersonNo = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property UseNote() As String
        Get
            Return strUseNote
        End Get
        Set(ByVal Value As String)
            If strUseNote = Value Then Return
            strUseNote = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property DepartmentNo() As String  '客户企业编号
        Get
            Return strDepartmentNo
        End Get
        Set(ByVal Value As String)
            If strDepartmentNo = Value Then Return
            strDepartmentNo = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property CarrierNo() As String  '运营商编号
        Get
            Return strCarrierNo
        End Get
        Set(ByVal Value As String)
            If strCarrierNo = Value Then Return
            strCarrierNo = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property WareHouseNo() As String  '仓库号
        Get
            Return strWareHouseNo
        End Get
        Set(ByVal Value As String)
            If strWareHouseNo = Value Then Return
            strWareHouseNo = Value
            ChangeObjStatus()
        End Set
    End Property
    '----------------------------------------------------------------------------------------
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        ' With the default argument the current CodeID is used; a new object still has -1 and
        ' returns False without setting an error message.
        If lKey < 0 Then lKey = lCodeID
        If lKey < 0 Then Return False
        Dim bRes As Boolean = False
        ' A missing row and a read error both jump to L1, so the caller only sees False and the
        ' appended message.
        If G_objService.DB_IsConnect = True Then
            If LoadDataFromDB(lKey) = True Then
                lCodeID = lKey
                bRes = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Marks the freshly read values as matching the database so SaveToDB does nothing until a
        ' setter changes a field.
        lObjStatus = SysObjStatusConstants.vOK
        Return bRes
L1:
        ' Failure wipes the object back to a new, keyless record rather than leaving a partial
        ' load.
        ClearData(False)
        strErrorMsg += ErrorToString()
        Return False
    End Function

    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lCodeID
        If lKey < 0 Then Return False
        ' Skips the database read when this exact row is already loaded and unedited; for any
        ' other status, edits are discarded by reloading.
        If lKey = lCodeID And lObjStatus = SysObjStatusConstants.vOK Then
            ' Dropping the key and switching to vAdd makes the next SaveToDB insert a second row
            ' with the same values.
            lCodeID = -1
            lObjStatus = SysObjStatusConstants.vAdd
            Return True
        End If
        If LoadFromDB(lKey) = True Then
            lCodeID = -1
            lObjStatus = SysObjStatusConstants.vAdd
            Return True
        End If
        Return False
    End Function

    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        Dim bRes As Boolean
        Dim strSQL As String
        If G_objService.DB_IsConnect = True Then
            ' vDelete and any other status fall to Case Else and return False with an error
            ' message.
            Select Case lObjStatus
                Case SysObjStatusConstants.vAdd '添加
                    strSQL = GetInsertSQL()
                    ' CodeID is not in the insert column list; the new key comes back from
                    ' DB_GetInsertID and must be positive to count as saved.
                    lCodeID = G_objService.DB_GetInsertID(strSQL, False)
                    If lCodeID > 0 Then
                        lObjStatus = SysObjStatusConstants.vOK
                        bRes = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.vModify '更新
                    strSQL = GetUpdateSQL()
                    ' The update targets lCodeID, so a vModify object must still hold the key it
                    ' was loaded with.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        lObjStatus = SysObjStatusConstants.vOK
                        bRes = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.vOK
                    bRes = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        Return bRes

L1:
        strErrorMsg += ErrorToString()
        Return False
    End Function

    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean '删除
        On Error GoTo L1
        If lKey < 0 Then lKey = lCodeID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Return Delete
        End If

        Delete = False
        Dim strSQL As String
        If G_objService.DB_IsConnect = True Then
            ' Deletes by the given key, but on success the current object is cleared and reset to
            ' vAdd even when that key was not its own.
            strSQL = "Delete TsMBLCode Where CodeID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                lObjStatus = SysObjStatusConstants.vAdd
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
        ' Clearing after the delete sets CodeID to -1, so a later SaveToDB inserts rather than
        ' updating a deleted row.
        ClearData(False)
        Return Delete
L1:
        strErrorMsg += ErrorToString()
        Return False
    End Function
    '----------------------------------------------------------------------------------------
    Private Function LoadDataFromDB(ByRef lKey As Integer) As Boolean
        On Error GoTo L0
        Dim ds As ADODB.Recordset
        Dim strSQL As String

        ' lKey is an Integer, so the concatenated text is always a number.
        strSQL = "Select * From TsMBLCode Where CodeID = " & lKey
        ds = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' No matching row closes the recordset and returns False, which LoadFromDB treats as a
        ' failure.
        If ds.EOF Then ds.Close() : Return False
        ' Setting the return value before the field reads means the error handler must return
        ' False explicitly on a failed conversion.
        LoadDataFromDB = True

        '数据装入对象
        lCodeType = G_objService.SB_MyVal(ds.Fields("CodeType").Value)
        strMstCode = G_objService.SB_MyTrim(ds.Fields("MstCode").Value)
        strSubCode = G_objService.SB_MyTrim(ds.Fields("SubCode").Value)
        lUseFlag = G_objService.SB_MyVal(ds.Fields("UseFlag").Value)
        lStatusType = G_objService.SB_MyVal(ds.Fields("StatusType").Value)
        dtMakingDate = G_objService.DB_MyDate(ds.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(ds.Fields("MakingPersonNo").Value)
        dtUseDate = G_objService.DB_MyDate(ds.Fields("UseDate").Value)
        strUsePersonNo = G_objService.SB_MyTrim(ds.Fields("UsePersonNo").Value)
        strUseNote = G_objService.SB_MyTrim(ds.Fields("UseNote").Value)
        strDepartmentNo = G_objService.SB_MyTrim(ds.Fields("DepartmentNo").Value)
        strCarrierNo = G_objService.SB_MyTrim(ds.Fields("CarrierNo").Value)
        strWareHouseNo = G_objService.SB_MyTrim(ds.Fields("WareHouseNo").Value)
        ds.Close()

        Exit Function
L0:
        strErrorMsg += ErrorToString()
        ' The recordset may be unassigned or already closed when the error occurs, hence both
        ' checks before closing.
        If Not ds Is Nothing AndAlso ds.State <> ADODB.ObjectStateEnum.adStateClosed Then ds.Close()
        Return False
    End Function

    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        ' Every column except CodeID is rewritten, so all fields must be loaded or set before an
        ' update or stored values are overwritten with defaults.
        strSQL = "Update TsMBLCode Set "
        strSQL += "CodeType=" & lCodeType & ","
        ' Text values go through SB_FormatSQLString and are wrapped in single quotes; numeric
        ' fields are concatenated bare.
        strSQL += "MstCode='" & G_objService.SB_FormatSQLString(strMstCode) & "',"
        strSQL += "SubCode='" & G_objService.SB_FormatSQLString(strSubCode) & "',"
        strSQL += "UseFlag=" & lUseFlag & ","
        strSQL += "StatusType=" & lStatusType & ","
        ' Dates are written as text in the fixed year-month-day hour:minute:second pattern.
        strSQL += "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL += "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL += "UseDate='" & Format(dtUseDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL += "UsePersonNo='" & G_objService.SB_FormatSQLString(strUsePersonNo) & "',"
        strSQL += "UseNote='" & G_objService.SB_FormatSQLString(strUseNote) & "',"
        strSQL += "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL += "WareHouseNo='" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
        strSQL += "CarrierNo='" & G_objService.SB_FormatSQLString(strCarrierNo) & "'"
        strSQL += " Where CodeID=" & lCodeID

        Return strSQL
    End Function

    Private Function GetInsertSQL() As String
        Dim strFields As String
        Dim strValues As String
        Dim strSQL As String

        strSQL = "Insert Into TsMBLCode ("

        ' The column order here must match the value order built below; DepartmentNo comes before
        ' UseNote in both lists.
        strFields = "CodeType,"
        strFields += "MstCode,"
        strFields += "SubCode,"
        strFields += "UseFlag,"
        strFields += "StatusType,"
        strFields += "MakingDate,"
        strFields += "MakingPersonNo,"
        strFields += "UseDate,"
        strFields += "UsePersonNo,"
        strFields += "DepartmentNo,"
        strFields += "UseNote,"
        strFields += "WareHouseNo,"
        strFields += "CarrierNo"

        strSQL = strSQL & strFields & ") Values("

        strValues = lCodeType & ","
        strValues = strValues & "'" & G_objService.SB_FormatSQLString(strMstCode) & "',"
        strValues = strValues & "'" & G_objService.SB_FormatSQLString(strSubCode) & "',"
        strValues = strValues & lUseFlag & ","
        strValues = strValues & lStatusType & ","
        strValues = strValues & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strValues = strValues & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strValues = strValues & "'" & Format(dtUseDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strValues = strValues & "'" & G_objService.SB_FormatSQLString(strUsePersonNo) & "',"
        strValues = strValues & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strValues = strValues & "'" & G_objService.SB_FormatSQLString(strUseNote) & "',"
        strValues = strValues & "'" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
        strValues = strValues & "'" & G_objService.SB_FormatSQLString(strCarrierNo) & "'"

        strSQL = strSQL & strValues & ")"

        Return strSQL
    End Function

    ''' <summary>
    ''' bCopy does not change what is reset: every call clears all fields, sets CodeID to -1 and
    ''' status to vAdd.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.vAdd
        lCodeID = -1
        lCodeType = 0
        strMstCode = ""
        strSubCode = ""
        lUseFlag = 0
        lStatusType = 0
        ' Both dates get the same fixed initial value rather than being left at the Date type's
        ' default.
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""
        dtUseDate = "1900-01-01"
        strUsePersonNo = ""
        strDepartmentNo = ""
        strUseNote = ""
        strCarrierNo = ""
        strWareHouseNo = ""
    End Sub

    Private Sub SetDefaultNew()
        ClearData(False)
    End Sub

    ''' <summary>
    ''' Only vOK becomes vModify; a vAdd object stays vAdd so edits before its first save still
    ''' produce an insert.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.vAdd
            Case SysObjStatusConstants.vModify
            Case SysObjStatusConstants.vOK
                lObjStatus = SysObjStatusConstants.vModify
            Case SysObjStatusConstants.vDelete
        End Select
    End Sub

    Public Function AddCode(ByVal strFromCode As String, ByVal strToCode As String) As Boolean
        ' Example: "X1000000005" to "X1000000020" passes, while "X1000005" to "X1000000020" fails
        ' here on length.
        If strFromCode.Length <> strToCode.Length Then
            strErrorMsg = "起始编号和结束编号长度必须一致!"
            Return False
        End If

        Dim strMstCodePrev As String = ""
        ' Only the last 9 characters are counted; in the example above the prefix is "X1" and the
        ' range becomes "000000005" to "000000020".
        If strFromCode.Length > 9 Then
            If Left(strFromCode, strFromCode.Length - 9) <> Left(strToCode, strToCode.Length - 9) Then
                strErrorMsg = "起始编号和结束编号前位" & strFromCode.Length - 9 & "必须一致!"
                Return False
            End If
            ' The shared prefix is stored once and put back in front of each generated long code.
            strMstCodePrev = Left(strFromCode, strFromCode.Length - 9)
            strFromCode = Microsoft.VisualBasic.Right(strFromCode, 9)
            strToCode = Microsoft.VisualBasic.Right(strToCode, 9)
        End If

        Dim bRes As Boolean = False
        ' The count comes from the service helper; anything above 10000 is refused before any row
        ' is written.
        Dim iCount As Integer = G_objService.SB_GetTwoStringSubstractCount(strFromCode, strToCode)
        If iCount > 10000 Then
            strErrorMsg = "增加编号数量不能超过10000个!"
            Return False
        End If

        Dim i As Integer
        ' The current object's type, short code and owner numbers are captured first because
        ' ClearData wipes them on every pass.
        Dim lCodeTypeO As Integer = lCodeType
        Dim strSubCodeO As String = strSubCode
        Dim strDepartmentNoO As String = strDepartmentNo
        Dim strCarrierNoO As String = strCarrierNo
        Dim strWareHouseNoO As String = strWareHouseNo

        For i = 0 To iCount - 1
            ' ClearData leaves the status at vAdd, and the fields below are set directly rather
            ' than through properties, so each SaveToDB inserts a new row.
            ClearData(False)
            lCodeType = lCodeTypeO
            strSubCode = strSubCodeO
            strDepartmentNo = strDepartmentNoO
            strCarrierNo = strCarrierNoO
            strWareHouseNo = strWareHouseNoO
            ' Each code is the prefix plus the starting suffix advanced by i via
            ' SB_AddStringCount.
            strMstCode = strMstCodePrev & G_objService.SB_AddStringCount(strFromCode, i)
            dtMakingDate = Now()
            strMakingPersonNo = G_objService.LG_GetParaStr(101)
            ' And does not short-circuit, so every save runs; the result stays True only if every
            ' insert succeeded, and is False when the count is 0.
            bRes = SaveToDB() And (i = 0 OrElse bRes)
        Next

        ' Afterwards the object holds the last inserted row, with vOK status if that insert
        ' succeeded.
        Return bRes
    End Function

    Public Function UseIt(ByVal lType As Integer, ByVal strValue As String) As Boolean
        '0=编码 1=长码 2=短码
        Dim strSQL1 As String
        Dim strSQL2 As String
        ' Each case builds a matching select and update, both limited to rows with UseFlag=0.
        Select Case lType
            Case 0
                ' Val reads leading digits only, so "12abc" looks up CodeID 12 and non-numeric
                ' text looks up 0.
                strSQL1 = "Select CodeID from TsMBLCode Where UseFlag=0 and (CodeID=" & Val(strValue) & ")"
                ' UseDate comes from the database server's GetDate(), not the client clock.
                strSQL2 = "Update TsMBLCode Set UseFlag=1,UseDate=GetDate(),UsePersonNo='" & G_objService.LG_GetParaStr(101) & "' Where UseFlag=0 and (CodeID=" & Val(strValue) & ")"
            Case 1
                ' Single quotes in the value are doubled so the text stays inside the SQL string
                ' literal.
                strSQL1 = "Select CodeID from TsMBLCode Where UseFlag=0 and (MstCode='" & Replace(strValue, "'", "''") & "')"
                strSQL2 = "Update TsMBLCode Set UseFlag=1,UseDate=GetDate(),UsePersonNo='" & G_objService.LG_GetParaStr(101) & "' Where UseFlag=0 and (MstCode='" & Replace(strValue, "'", "''") & "')"
            Case 2
                strSQL1 = "Select CodeID from TsMBLCode Where UseFlag=0 and (SubCode='" & Replace(strValue, "'", "''") & "')"
                strSQL2 = "Update TsMBLCode Set UseFlag=1,UseDate=GetDate(),UsePersonNo='" & G_objService.LG_GetParaStr(101) & "' Where UseFlag=0 and (SubCode='" & Replace(strValue, "'", "''") & "')"
            Case Else
                Return False
        End Select
        Dim ds As ADODB.Recordset
        ' The select only checks that an unused match exists; the update then marks every unused
        ' row matching the condition.
        ds = G_objService.DB_ExecSelectSQL(strSQL1, False)
        If ds.EOF = False Then
            ds.Close()
            Return G_objService.DB_ExecUpdateSQL(strSQL2, False)
        End If
        ds.Close()
        ' Returns False for an already-used or unknown code as well as for an unknown lType, with
        ' no error message set.
        Return False
    End Function

End Class
