' Maps one row of the MTAssociateUser table, keyed by the integer AssociateUserID, onto private
' fields that callers read and write through properties. The number in lObjStatus drives
' persistence: ClearData sets it to 0 so SaveToDB inserts, a successful load or save sets it to 1
' so SaveToDB does nothing, and each setter of a data column turns 1 into 2 so SaveToDB issues an
' update. Every database call goes through G_objService, which must hold a connected service
' before LoadFromDB, SaveToDB or Delete run. Those methods report failure by returning False and
' appending text to ErrorMessage.
Imports ADODB
Imports CalvoBex.SysXmlFun
Public Class MTAssociateUser
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Persistence state as SaveToDB reads it: 0 means no stored row yet (insert), 1 means the
    ''' fields match the stored row (nothing to do), 2 means edited since the last load or save
    ''' (update); any other value makes SaveToDB fail.
    ''' </summary>
    Dim lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Failing methods append to this text and nothing in the class resets it, so it accumulates
    ''' across calls unless the caller clears it through ErrorMessage first.
    ''' </summary>
    Dim strErrorMsg As String
    ''' <summary>
    ''' Table key; -1 after ClearData stands for no stored row, and LoadFromDB, CopyFromDB and
    ''' Delete fall back to it when called without a key.
    ''' </summary>
    Dim lAssociateUserID As Int32
    Dim strObectNo As String
    Dim strEmployeeNo As String
    Dim strWXPublicOpenID As String
    Dim strWXProgramOpenID As String
    Dim strMakingPersonNo As String
    ''' <summary>
    ''' Neither date is stamped by SaveToDB; both are written exactly as held, so callers set
    ''' MakingDate, LastDate and the two person numbers themselves before saving.
    ''' </summary>
    Dim dtMakingDate As Date
    Dim strLastPersonNo As String
    Dim dtLastDate As Date
    Public Sub New()
        MyBase.New()
        SetDefaultNew()
    End Sub
    Public Function SetService(objSvc As CalvoBex.SysServer) As Boolean
        ' The service is stored only when it already reports a connection; on False the previously
        ' held G_objService stays in place.
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function
    Public Overloads Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' The status is written directly, without ChangeObjStatus, so a caller can force the
            ' next SaveToDB to insert (0) or update (2).
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property
    Public Overloads Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
        Set(ByVal Value As String)
            strErrorMsg = Value
        End Set
    End Property
    '内码
    Public Overloads Property AssociateUserID() As Int32
        Get
            AssociateUserID = lAssociateUserID
        End Get
        Set(ByVal Value As Int32)
            ' Unlike the data setters this does not call ChangeObjStatus; changing the key only
            ' redirects which row the next update, default load or default delete targets.
            lAssociateUserID = Value
        End Set
    End Property
    '对象编号
    Public Overloads Property ObectNo() As String
        Get
            ObectNo = strObectNo
        End Get
        Set(ByVal Value As String)
            ' Only a real change marks the object edited, so assigning the value it already holds
            ' leaves a loaded object at status 1.
            If strObectNo <> Value Then
                strObectNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '员工信息
    Public Overloads Property EmployeeNo() As String
        Get
            EmployeeNo = strEmployeeNo
        End Get
        Set(ByVal Value As String)
            If strEmployeeNo <> Value Then
                strEmployeeNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '微信关注用户公众号OPENID
    Public Overloads Property WXPublicOpenID() As String
        Get
            WXPublicOpenID = strWXPublicOpenID
        End Get
        Set(ByVal Value As String)
            If strWXPublicOpenID <> Value Then
                strWXPublicOpenID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '微信关注用户小程序OPENID
    Public Overloads Property WXProgramOpenID() As String
        Get
            WXProgramOpenID = strWXProgramOpenID
        End Get
        Set(ByVal Value As String)
            If strWXProgramOpenID <> Value Then
                strWXProgramOpenID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '建档人员
    Public Overloads Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo <> Value Then
                strMakingPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '设档日期
    Public Overloads Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '异动管理员
    Public Overloads Property LastPersonNo() As String
        Get
            LastPersonNo = strLastPersonNo
        End Get
        Set(ByVal Value As String)
            If strLastPersonNo <> Value Then
                strLastPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '异动时间
    Public Overloads Property LastDate() As Date
        Get
            LastDate = dtLastDate
        End Get
        Set(ByVal Value As Date)
            If dtLastDate <> Value Then
                dtLastDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Reads the row for lKey, or for the current key when lKey is omitted; when both are negative
    ''' it returns False without touching the fields or the message.
    ''' </summary>
    Public Overloads Function LoadFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        Dim bReadOK As Boolean
        On Error GoTo ErrHand
        If lKey < 0 Then lKey = lAssociateUserID
        If lKey < 0 Then Exit Function

        bReadOK = False
        If G_objService.DB_IsConnect = True Then
            If LoadDataFromDB(lKey) = True Then
                lAssociateUserID = lKey
                bReadOK = True
            Else
                ' A missing row also jumps to ErrHand, so a load that reaches the database and
                ' fails leaves the object cleared (status 0, key -1) instead of holding stale
                ' values.
                GoTo ErrHand
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrHand
        End If
        ' LoadDataFromDB writes the fields directly rather than through the setters, so the status
        ' is set here once instead of being driven to 2.
        lObjStatus = 1
        LoadFromDB = bReadOK
        Exit Function
ErrHand:
        Call ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function
    ''' <summary>
    ''' Turns this object into an unsaved copy of a stored row: the fields keep the row's values
    ''' while the key becomes -1 and the status 0, so the next SaveToDB inserts a new row. After
    ''' LoadFromDB(15) the status is 1 and CopyFromDB() skips the read; if fields were edited
    ''' (status 2) it reloads row 15 first, discarding the edits.
    ''' </summary>
    Public Overloads Function CopyFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        If lKey < 0 Then lKey = lAssociateUserID
        ' Both keys negative returns False, the function's default value, with no message set.
        If lKey < 0 Then
            Exit Function
        End If
        If lKey = lAssociateUserID And lObjStatus = 1 Then
            lAssociateUserID = -1
            lObjStatus = 0
            CopyFromDB = True
        Else
            If LoadFromDB(lKey) = True Then
                lAssociateUserID = -1
                lObjStatus = 0
                CopyFromDB = True
            Else
                CopyFromDB = False
            End If
        End If
    End Function
    ''' <summary>
    ''' Acts on the status; a successful insert or update sets it to 1, so a second call without
    ''' edits does nothing and returns True.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        Dim strSQL As String
        On Error GoTo ErrHand

        SaveToDB = False
        If G_objService.DB_IsConnect = True Then
            Select Case lObjStatus
                Case 0                               ''新增
                    strSQL = GetInsertSQL()
                    ' The new key comes back from the service, and any value not above zero is
                    ' treated as a failed insert.
                    lAssociateUserID = G_objService.DB_GetInsertID(strSQL, False)
                    If lAssociateUserID > 0 Then
                        lObjStatus = 1
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrHand
                    End If
                Case 2                               ''变更
                    strSQL = GetUpdateSQL()
                    ' The statement rewrites every data column of the row whose key is
                    ' lAssociateUserID, whether or not that column changed.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = False Then
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrHand
                    Else
                        lObjStatus = 1
                        SaveToDB = True
                    End If
                Case 1
                    SaveToDB = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrHand
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrHand
        End If
        Exit Function
ErrHand:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function
    ''' <summary>
    ''' Deletes the row for lKey, or for the current key when lKey is omitted; on success this
    ''' object is cleared even when lKey named a different row from the one it holds.
    ''' </summary>
    Public Overloads Function Delete(Optional ByVal lKey As Int32 = -1) As Boolean
        Dim strSQL As String
        On Error GoTo ErrHand
        If lKey < 0 Then lKey = lAssociateUserID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect() = True Then
            strSQL = "Delete From MTAssociateUser Where AssociateUserID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                lObjStatus = 0
                Call ClearData(False)
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrHand
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrHand
        End If
        Exit Function
ErrHand:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function
    ''' <summary>
    ''' Fills every field from the single row matching lKey, returning False when no row matches;
    ''' the key field is overwritten from the row and the caller sets the status afterwards.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Int32) As Boolean
        Dim rsData As ADODB.Recordset
        On Error GoTo ErrHand
        rsData = G_objService.DB_ExecSelectSQL("Select * From MTAssociateUser Where AssociateUserID = " & lKey, False)
        If rsData.EOF = True Then
            LoadDataFromDB = False
            rsData.Close()
            Exit Function
        Else
            LoadDataFromDB = True
            lAssociateUserID = G_objService.SB_MyVal(rsData.Fields("AssociateUserID").Value)         ''内码
            strObectNo = G_objService.SB_MyTrim(rsData.Fields("ObectNo").Value)       ''对象编号
            strEmployeeNo = G_objService.SB_MyTrim(rsData.Fields("EmployeeNo").Value)       ''员工信息
            strWXPublicOpenID = G_objService.SB_MyTrim(rsData.Fields("WXPublicOpenID").Value)       ''微信关注用户公众号OPENID
            strWXProgramOpenID = G_objService.SB_MyTrim(rsData.Fields("WXProgramOpenID").Value)       ''微信关注用户小程序OPENID
            strMakingPersonNo = G_objService.SB_MyTrim(rsData.Fields("MakingPersonNo").Value)       ''建档人员
            dtMakingDate = G_objService.DB_MyDate(rsData.Fields("MakingDate").Value)         ''设档日期
            strLastPersonNo = G_objService.SB_MyTrim(rsData.Fields("LastPersonNo").Value)       ''异动管理员
            dtLastDate = G_objService.DB_MyDate(rsData.Fields("LastDate").Value)         ''异动时间
        End If
        rsData.Close()
        Exit Function
ErrHand:
        ' On the error path the recordset is closed only when it was created and is not already
        ' closed.
        If Not rsData Is Nothing AndAlso rsData.State <> ADODB.ObjectStateEnum.adStateClosed Then rsData.Close()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
    End Function
    ''' <summary>
    ''' Builds one UPDATE that sets all eight data columns; text passes through SB_FormatSQLString
    ''' before being quoted, and dates are written with the yyyy-MM-dd HH:mm:ss pattern, a 24-hour
    ''' time.
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update MTAssociateUser Set "
        strSQL = strSQL & "ObectNo='" & G_objService.SB_FormatSQLString(strObectNo) & "',"       ''对象编号
        strSQL = strSQL & "EmployeeNo='" & G_objService.SB_FormatSQLString(strEmployeeNo) & "',"       ''员工信息
        strSQL = strSQL & "WXPublicOpenID='" & G_objService.SB_FormatSQLString(strWXPublicOpenID) & "',"       ''微信关注用户公众号OPENID
        strSQL = strSQL & "WXProgramOpenID='" & G_objService.SB_FormatSQLString(strWXProgramOpenID) & "',"       ''微信关注用户小程序OPENID
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"       ''建档人员
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"         ''设档日期
        strSQL = strSQL & "LastPersonNo='" & G_objService.SB_FormatSQLString(strLastPersonNo) & "',"       ''异动管理员
        strSQL = strSQL & "LastDate='" & Format(dtLastDate, "yyyy-MM-dd HH:mm:ss") & "'"         ''异动时间

        ' The WHERE clause uses the key held now, so it must still be the key that was loaded or
        ' inserted.
        strSQL = strSQL & " Where AssociateUserID=" & lAssociateUserID
        GetUpdateSQL = strSQL
    End Function
    ''' <summary>
    ''' The INSERT omits the key column; SaveToDB takes the new key from DB_GetInsertID. The column
    ''' list and the value list below must stay in the same order, or values land in the wrong
    ''' columns.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into MTAssociateUser ("
        strSQL = strSQL & "ObectNo,"         ''对象编号
        strSQL = strSQL & "EmployeeNo,"         ''员工信息
        strSQL = strSQL & "WXPublicOpenID,"         ''微信关注用户公众号OPENID
        strSQL = strSQL & "WXProgramOpenID,"         ''微信关注用户小程序OPENID
        strSQL = strSQL & "MakingPersonNo,"         ''建档人员
        strSQL = strSQL & "MakingDate,"         ''设档日期
        strSQL = strSQL & "LastPersonNo,"         ''异动管理员
        strSQL = strSQL & "LastDate"         ''异动时间
        strSQL = strSQL & ") Values("

        '对象编号
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strObectNo) & "',"
        '员工信息
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strEmployeeNo) & "',"
        '微信关注用户公众号OPENID
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWXPublicOpenID) & "',"
        '微信关注用户小程序OPENID
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWXProgramOpenID) & "',"
        '建档人员
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        '设档日期
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        '异动管理员
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLastPersonNo) & "',"
        '异动时间
        strSQL = strSQL & "'" & Format(dtLastDate, "yyyy-MM-dd HH:mm:ss") & "'"
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function
    ''' <summary>
    ''' Resets every field to its empty default and the status to 0, so a cleared object is saved as
    ''' a new row; the dates are assigned from a string literal that VB converts to Date.
    ''' </summary>
    Public Overloads Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = 0
        lAssociateUserID = -1         ''内码
        strObectNo = ""         ''对象编号
        strEmployeeNo = ""         ''员工信息
        strWXPublicOpenID = ""         ''微信关注用户公众号OPENID
        strWXProgramOpenID = ""         ''微信关注用户小程序OPENID
        strMakingPersonNo = ""         ''建档人员
        dtMakingDate = "1900-01-01"         ''设档日期
        strLastPersonNo = ""         ''异动管理员
        dtLastDate = "1900-01-01"         ''异动时间
    End Sub
    ''' <summary>
    ''' A new object therefore starts cleared, with key -1 and status 0.
    ''' </summary>
    Private Sub SetDefaultNew()
        Call ClearData(False)
    End Sub
    ''' <summary>
    ''' Only status 1 moves to 2; a new object stays at 0 so it is still inserted, an edited one
    ''' stays at 2, and 3 or any other value is left as is, which SaveToDB then rejects.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case 0 ''新增
            Case 2 ''变更
            Case 1 ''正常
                lObjStatus = 2 ''变更
            Case 3
            Case Else

        End Select
    End Sub
End Class
