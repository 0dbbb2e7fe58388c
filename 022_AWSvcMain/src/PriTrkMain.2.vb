' Maps one row of the PriTrkMain table, with its location fields and a link to a PriTrkFeeOP row.
' It tracks state the same way that class does: setters move a loaded object to changed, and
' SaveToDB picks insert, update or nothing from that state. It also manages the linked fee option.
' An insert without a link may first save a default PriTrkFeeOP and keep its key. A copy drops the
' link. Delete removes the linked fee option row in the same SQL call. A connected SysServer must
' be set through SetService before any data method runs.
Imports CalvoBex
Imports CalvoBex.SysConst
Imports ADODB
Public Class PriTrkMain
    Inherits SysBaseCargo
    ''' <summary>
    ''' Same lifecycle state as in PriTrkFeeOP; SaveToDB reads it to choose insert, update or
    ''' nothing.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    Private strErrorMsg As String

    Private lPriTrkMainID As Integer
    ''' <summary>
    ''' Link to the PriTrkFeeOP row. SaveToDB treats values below 1 as no link and may create one on
    ''' insert.
    ''' </summary>
    Private lPriTrkFeeOPID As Integer
    Private lPriTrkMainType As Integer
    Private strMainProvinceNo As String
    Private strMainCityNo As String
    Private strMainAreaNo As String
    Private strMainAddr As String
    Private strPriTrkMainNote As String
    '==========================================
    '功能：构造函数
    '==========================================
    Public Sub New()
        MyBase.New()
        ' The object starts blank, in OSTATUS_ADDNEW, with both key and link at -1.
        SetDefaultNew()
    End Sub
    '==========================================
    '功能：置所用的服务
    '==========================================
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        ' Stored only when connected; on False the previously held service stays in use.
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    '==========================================
    '功能：对象的状态
    '==========================================
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal lValue As SysObjStatusConstants)
            ' Direct assignment skips ChangeObjStatus and so controls what the next SaveToDB does.
            If lObjStatus <> lValue Then
                lObjStatus = lValue
            End If
        End Set
    End Property
    '==========================================
    '功能：对象的错误信息
    '==========================================
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property
    '==========================================
    '功能：PriTrkMainID
    '内部使用，使用者通过LoadFromDB调用设置
    '==========================================
    Public Property PriTrkMainID() As Integer
        Get
            Return lPriTrkMainID
        End Get
        Set(ByVal lValue As Integer)
            ' No ChangeObjStatus here, so changing the key alone never makes SaveToDB write
            ' anything.
            lPriTrkMainID = lValue
        End Set
    End Property
    '==========================================
    '功能：PriTrkFeeOPID
    '==========================================
    Public Property PriTrkFeeOPID() As Integer
        Get
            Return lPriTrkFeeOPID
        End Get
        Set(ByVal lValue As Integer)
            ' A new link marks a loaded object changed, so the next update writes the new
            ' PriTrkFeeOPID.
            If lPriTrkFeeOPID <> lValue Then
                lPriTrkFeeOPID = lValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '==========================================
    '功能：PriTrkMainType
    '==========================================
    Public Property PriTrkMainType() As String
        Get
            ' The Integer field is exposed as a String property, so the getter converts it; for
            ' example, 3 is returned as "3", and the setter converts the incoming text back to
            ' Integer.
            Return lPriTrkMainType
        End Get
        Set(ByVal lValue As String)
            If lPriTrkMainType <> lValue Then
                lPriTrkMainType = lValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '==========================================
    '功能：MainProvinceNo
    '==========================================
    Public Property MainProvinceNo() As String
        Get
            Return strMainProvinceNo
        End Get
        Set(ByVal lValue As String)
            ' Nothing and an empty string compare equal in VB, so switching between them marks no
            ' change.
            If strMainProvinceNo <> lValue Then
                strMainProvinceNo = lValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '==========================================
    '功能：MainCityNo
    '==========================================
    Public Property MainCityNo() As String
        Get
            Return strMainCityNo
        End Get
        Set(ByVal lValue As String)
            If strMainCityNo <> lValue Then
                strMainCityNo = lValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '==========================================
    '功能：MainAreaNo
    '==========================================
    Public Property MainAreaNo() As String
        Get
            Return strMainAreaNo
        End Get
        Set(ByVal lValue As String)
            If strMainAreaNo <> lValue Then
                strMainAreaNo = lValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '==========================================
    '功能：MainAddr
    '==========================================
    Public Property MainAddr() As String
        Get
            Return strMainAddr
        End Get
        Set(ByVal lValue As String)
            If strMainAddr <> lValue Then
                strMainAddr = lValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '==========================================
    '功能：PriTrkMainNote
    '==========================================
    Public Property PriTrkMainNote() As String
        Get
            Return strPriTrkMainNote
        End Get
        Set(ByVal lValue As String)
            If strPriTrkMainNote <> lValue Then
                strPriTrkMainNote = lValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '==========================================
    '功能：装载对象的值
    '==========================================
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Same contract as the PriTrkFeeOP version: runtime errors jump to L1, which clears the
        ' object.
        On Error GoTo L1
        Dim bRtnValue As Boolean
        '判断键值
        If lKey < 0 Then
            ' A negative argument falls back to the object's own key.
            lKey = lPriTrkMainID
        End If
        If lKey < 0 Then
            ' With no usable key, the function returns its default False with no message.
            Exit Function
        End If

        bRtnValue = False

        If G_objService.DB_IsConnect = True Then
            ' Besides the location fields, LoadDataFromDB also reads the fee option link, so a
            ' loaded object knows which PriTrkFeeOP row it uses.
            If LoadDataFromDB(lKey) = True Then
                '保留数据库内的记录键
                lPriTrkMainID = lKey
                bRtnValue = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        '设置对象状态
        lObjStatus = SysObjStatusConstants.OSTATUS_DBCONNECT
        ' Success path only: the status becomes connected here, after the key has been kept.
        LoadFromDB = bRtnValue
        Exit Function
L1:
        ' Failure leaves the object blank with key and link at -1, plus the appended error text.
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function
    '==========================================
    '功能：根据已有对象复制的对象,
    '        已有对象必须是从数据库中装入的
    '==========================================
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then
            lKey = lPriTrkMainID
        End If
        If lKey < 0 Then
            Return False
        End If

        '同一记录，而且是连结到数据库的，设置为增加状态
        If lKey = lPriTrkMainID And lObjStatus = SysObjStatusConstants.OSTATUS_DBCONNECT Then
            ' Dropping the key makes the next SaveToDB insert rather than update.
            lPriTrkMainID = -1
            ' The copy drops lPriTrkFeeOPID, so the original keeps its own fee option row and
            ' SaveToDB may create a new one for the copy.
            lPriTrkFeeOPID = -1
            lObjStatus = SysObjStatusConstants.OSTATUS_ADDNEW
            Return True
        End If
        '非连结到数据库的对象，重新装入
        If LoadFromDB(lKey) Then
            '重新复制一份
            lPriTrkMainID = -1
            ' The reload path resets the link the same way, so a copy never shares the source's
            ' fee option row.
            lPriTrkFeeOPID = -1
            '设置状态为增加
            lObjStatus = SysObjStatusConstants.OSTATUS_ADDNEW
            Return True
        Else
            Return False
        End If
    End Function
    '==========================================
    '功能：保存数据到数据库
    '==========================================
    Public Function SaveToDB() As Boolean
        ' Inserts may first create a fee option row; updates and no-ops behave as in PriTrkFeeOP.
        On Error GoTo L1
        Dim strSQL As String
        Dim bRtnValue As Boolean
        '判断状态
        If G_objService.DB_IsConnect = True Then
            Select Case lObjStatus
                Case SysObjStatusConstants.OSTATUS_ADDNEW
                    '增加
                    '自动生成编号
                    If lPriTrkFeeOPID < 1 Then
                        ' A link below 1 triggers creating a fee option row, but only when system
                        ' value 21100 evaluates to 0 through SB_MyVal.
                        If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21100)) = 0 Then
                            ' The helper is saved with its ClearData defaults, so its own
                            ' PriTrkMainID stays -1; nothing here links it back to this row.
                            Dim objPriTrkFeeOP As New PriTrkFeeOP
                            ' The extra parentheses pass G_objService as a value expression; the
                            ' helper gets the same service as this object.
                            objPriTrkFeeOP.SetService((G_objService))
                            ' A failed helper save is not reported. lPriTrkFeeOPID keeps its value
                            ' below 1, and the main insert still goes ahead with it.
                            If objPriTrkFeeOP.SaveToDB = True Then
                                lPriTrkFeeOPID = objPriTrkFeeOP.PriTrkFeeOPID
                            End If
                        End If
                    End If
                    ' The link is settled before the insert text is built, so a key just created
                    ' by the helper is written into this row.
                    strSQL = GetInsertSQL()
                    lPriTrkMainID = G_objService.DB_GetInsertID(strSQL, False)
                    ' An id of 0 or less counts as a failed insert.
                    If lPriTrkMainID > 0 Then
                        '设置对象状态为连接
                        lObjStatus = SysObjStatusConstants.OSTATUS_DBCONNECT
                        '返回成功值
                        bRtnValue = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.OSTATUS_CHANGED
                    '修改
                    strSQL = GetUpdateSQL()
                    ' Only a True result returns the object to connected; otherwise it stays
                    ' changed for a retry.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        '设置对象状态为连接
                        lObjStatus = SysObjStatusConstants.OSTATUS_DBCONNECT
                        '返回成功值
                        bRtnValue = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.OSTATUS_DBCONNECT
                    '什么也不作
                    bRtnValue = True
                ' Any other status, such as OSTATUS_DELETE, fails with a message.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        '返回
        Return bRtnValue
L1:
        ' Field values survive a failed save, so the caller can fix them and retry.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False '发生错误
    End Function
    '==========================================
    '功能：删除从数据库中的对象
    '==========================================
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        Dim strSQL As String
        Dim bRtnValue As Boolean
        '判断键值
        If lKey < 0 Then
            ' Same key fallback as LoadFromDB; a negative result is rejected with a message.
            lKey = lPriTrkMainID
        End If
        If lKey < 0 Then
            strErrorMsg = "请输入编号!"
            Return False
        End If

        bRtnValue = False

        If G_objService.DB_IsConnect = True Then
            ' The row is read first to learn which fee option it links. This overwrites the fields
            ' of this object with the stored ones. If the row is not found, no fee option is
            ' deleted.
            Dim lFeeOPID As Integer = -1
            If LoadDataFromDB(lKey) = True Then lFeeOPID = lPriTrkFeeOPID
            '删除
            strSQL = "Delete From PriTrkMain Where PriTrkMainID= " & lKey
            ' Both statements go to DB_ExecUpdateSQL as one text joined by vbCrLf. For example,
            ' key 12 linked to fee option 40 gives a delete of PriTrkMain 12 followed by one of
            ' PriTrkFeeOP 40, while a link of 0 or -1 adds nothing.
            If lFeeOPID > 0 Then
                strSQL = strSQL & vbCrLf
                strSQL = strSQL & "Delete From PriTrkFeeOP Where PriTrkFeeOPID= " & lFeeOPID
            End If
            ' One result covers both statements. On failure, the object keeps the fields just
            ' loaded from the row.
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                '成功删除把状态设置为增加
                lObjStatus = SysObjStatusConstants.OSTATUS_ADDNEW
                bRtnValue = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            bRtnValue = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        '清除数据
        Call ClearData()
        ' ClearData has reset the object to a blank new record, so it no longer points at the
        ' deleted rows.
        Return bRtnValue
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function
    '==========================================
    '功能：从数据库中装载数据
    '==========================================
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        ' Reads the row for lKey and copies its columns, including the fee option link. Callers
        ' set the key and status; Delete calls it only to learn the link.
        On Error GoTo L0
        Dim strSQL As String
        Dim bRtnValue As Boolean
        Dim adoRcd As Recordset

        strSQL = "Select * From PriTrkMain Where PriTrkMainID = " & lKey
        adoRcd = G_objService.DB_ExecSelectSQL(strSQL, False)
        '判断是否存在

        If adoRcd.EOF Then
            '数据不存在
            adoRcd.Close()
            ' When no row matches, no field is assigned and the object keeps its previous values.
            LoadDataFromDB = False
            Exit Function
        End If

        bRtnValue = True

        ' The stored link is read first; Delete and LoadFromDB both rely on it being refreshed
        ' here.
        lPriTrkFeeOPID = G_objService.SB_MyVal(adoRcd.Fields("PriTrkFeeOPID").Value)
        lPriTrkMainType = G_objService.SB_MyVal(adoRcd.Fields("PriTrkMainType").Value)
        strMainProvinceNo = G_objService.SB_MyTrim(adoRcd.Fields("MainProvinceNo").Value)
        strMainCityNo = G_objService.SB_MyTrim(adoRcd.Fields("MainCityNo").Value)
        strMainAreaNo = G_objService.SB_MyTrim(adoRcd.Fields("MainAreaNo").Value)
        strMainAddr = G_objService.SB_MyTrim(adoRcd.Fields("MainAddr").Value)
        strPriTrkMainNote = G_objService.SB_MyTrim(adoRcd.Fields("PriTrkMainNote").Value)
        adoRcd.Close()
        Return bRtnValue
L0:
        ' Text from the trapped error is appended to whatever message is already there.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function
    '==========================================
    '功能：生成修改语句
    '==========================================
    Private Function GetUpdateSQL() As String
        ' One UPDATE over all seven data columns, keyed by lPriTrkMainID. Location texts are
        ' quoted after SB_FormatSQLString, while the link and the type go in unquoted.
        Dim strSQL As String

        strSQL = "Update PriTrkMain Set "
        strSQL = strSQL & "PriTrkFeeOPID=" & lPriTrkFeeOPID & ","
        strSQL = strSQL & "PriTrkMainType=" & G_objService.SB_FormatSQLString(lPriTrkMainType) & ","
        strSQL = strSQL & "MainProvinceNo='" & G_objService.SB_FormatSQLString(strMainProvinceNo) & "',"
        strSQL = strSQL & "MainCityNo='" & G_objService.SB_FormatSQLString(strMainCityNo) & "',"
        strSQL = strSQL & "MainAreaNo='" & G_objService.SB_FormatSQLString(strMainAreaNo) & "',"
        strSQL = strSQL & "MainAddr='" & G_objService.SB_FormatSQLString(strMainAddr) & "',"
        strSQL = strSQL & "PriTrkMainNote='" & G_objService.SB_FormatSQLString(strPriTrkMainNote) & "'"
        strSQL = strSQL & " Where PriTrkMainID=" & lPriTrkMainID

        Return strSQL
    End Function
    '==========================================
    '功能：生成增加语句
    '==========================================
    Private Function GetInsertSQL() As String
        ' The key column is left out; SaveToDB takes the new key from DB_GetInsertID, and the link
        ' is written first so a helper-created fee option is stored with the row.
        Dim strSQL As String

        strSQL = "Insert Into PriTrkMain ("
        strSQL = strSQL & "PriTrkFeeOPID,"
        strSQL = strSQL & "PriTrkMainType,"
        strSQL = strSQL & "MainProvinceNo,"
        strSQL = strSQL & "MainCityNo,"
        strSQL = strSQL & "MainAreaNo,"
        strSQL = strSQL & "MainAddr,"
        strSQL = strSQL & "PriTrkMainNote"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lPriTrkFeeOPID & ","
        ' Value order must match the column list above; the type value is written without quotes.
        strSQL = strSQL & G_objService.SB_FormatSQLString(lPriTrkMainType) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMainProvinceNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMainCityNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMainAreaNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMainAddr) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPriTrkMainNote) & "'"
        strSQL = strSQL & ")"

        Return strSQL
    End Function
    '==========================================
    '功能：清除数据,
    ' bCopy=true表示清除数据时是在做拷贝动作
    '==========================================
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        '设置为初始状态
        '注意：更改默认值，必须修改构造函数的值
        lObjStatus = SysObjStatusConstants.OSTATUS_ADDNEW
        '数据初始
        lPriTrkMainID = -1
        ' A link of -1 means no fee option, and SaveToDB's check below 1 treats it that way.
        lPriTrkFeeOPID = -1
        lPriTrkMainType = 0
        strMainProvinceNo = ""
        strMainCityNo = ""
        strMainAreaNo = ""
        strMainAddr = ""
        strPriTrkMainNote = ""
    End Sub
    '==========================================
    '功能：设置默认新建时的值
    '==========================================
    Private Sub SetDefaultNew()
        ' Construction and a reset share one set of defaults through ClearData.
        Call ClearData()
    End Sub
    '==========================================
    '功能：更改状态
    '     连接状态变为更改状态
    '==========================================
    Private Sub ChangeObjStatus()
        ' Only a connected object moves, to OSTATUS_CHANGED. New objects stay ADDNEW so their
        ' edits are inserted, and the other states are kept.
        Select Case lObjStatus
            Case SysObjStatusConstants.OSTATUS_ADDNEW
            Case SysObjStatusConstants.OSTATUS_CHANGED
            Case SysObjStatusConstants.OSTATUS_DBCONNECT
                lObjStatus = SysObjStatusConstants.OSTATUS_CHANGED
            Case SysObjStatusConstants.OSTATUS_DELETE
        End Select
    End Sub

End Class
