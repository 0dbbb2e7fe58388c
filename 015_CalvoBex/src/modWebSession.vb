''' <summary>
''' Keeps the logged-in user's context in ASP.NET Session state and tracks running sessions in a
''' DataTable stored in Application state under "G_Running". Each page calls WebSS_CheckConnect,
''' which copies the Session keys into a SysUserData through numbered slots, rejects users who are
''' not logged in or who fail the single-login check, stamps LastTime on the user's row, and sets
''' the request and response encodings. G_WriteToLoginInfo writes the same slots back to the
''' Session. RunUserLogin adds or reuses a row, and WebSS_CheckApp routes application and session
''' start/end events so that rows are removed when sessions end. Every routine that touches
''' "G_Running" first calls WebSub_CheckUserTableValid, so the table exists before it is read.
''' </summary>
Module modWebSession
    '--- 通过Session获得当前登录用户的所有信息到用户全局数据中去
    Public Function WebSS_CheckConnect(ByVal oUserData As SysUserData, ByRef oForm As System.Web.UI.Page, ByRef strErrorMsg As String, ByRef lErrorType As Integer) As Boolean
        Dim iCodePage As Integer

        On Error GoTo L0

        Call DBSys_CheckArray()
        Call G_ReadFromLoginInfo(oForm, strErrorMsg, oUserData)
        ' The Session values have already been copied into oUserData, so an empty user number
        ' means nobody has logged in on this session.
        If oUserData.G_strUserNo.Length = 0 Then
            '尚未登录
            lErrorType = 10
            Return False
        ElseIf WebSub_CheckLoginParallel(oForm, CType(oForm.Session.Item("LGUserNo"), String), strErrorMsg) = False Then
            lErrorType = 11
            Return False
        End If
        ' Only reached after both checks pass, so LastTime is refreshed for sessions that are
        ' allowed to continue.
        Call RunUserSetLastTime(oForm.Application, CType(oForm.Session.Item("LGUserNo"), String))

        '--- 获得语言后设置文字显示代码页，有利于文字显示
        iCodePage = Val(oForm.Session.Item("SSCodeVal"))
        If iCodePage = 0 Then iCodePage = 936
        If JalteRo() = 1 Then
            iCodePage = 949
        End If
        ' Both sides use the same code page, so posted form data is decoded with the encoding the
        ' page was sent in.
        oForm.Response.ContentEncoding = System.Text.Encoding.GetEncoding(iCodePage)
        oForm.Request.ContentEncoding = System.Text.Encoding.GetEncoding(iCodePage)
        ' The charset header comes from the encoding's web name, so the browser's declared charset
        ' matches the bytes written.
        oForm.Response.Charset = oForm.Response.ContentEncoding.WebName

        lErrorType = 0
        Return True
' Any runtime error in the steps above, including one raised inside a called routine, lands here.
' It is logged and reported as type 20, while type 10 means not logged in and 11 means a failed
' single-login check.
L0:
        G_WriteDebug("WebSS_CheckConnect", Err.Description)
        lErrorType = 20
        Return False
    End Function


    '--- 判断当前是否是登录页面
    Public Function IsLoginPage(ByVal strURL As String) As Boolean
        ' The match is case-insensitive and can be anywhere in the URL, query string included.
        ' InStr returns 0 when the text is absent.
        If InStr(strURL, "syslogin.aspx", CompareMethod.Text) <= 0 Then
            IsLoginPage = False
        Else
            IsLoginPage = True
        End If
    End Function

    Public Sub InitSysArray(ByRef MyCache As System.Web.Caching.Cache)
        G_Array = New SysArray

        ' The cache entry and G_Array point to the same object, so data loaded on the next line is
        ' also reached through the cache.
        MyCache.Item("G_Array") = G_Array
        Call G_Array.InitArrayFrmDB(False, 0)
    End Sub

    '--- 通过Session获得当前登录用户的所有信息到用户全局数据中去
    Private Function G_ReadFromLoginInfo(ByRef oForm As System.Web.UI.Page, ByRef strErrorMsg As String, ByVal oUserData As SysUserData) As Boolean
        ' String slots 100–113 and 200 mirror G_WriteToLoginInfo one to one. The string and
        ' integer slot numbers are separate, so the paired 120 and 200 calls further down do not
        ' overwrite each other.
        Call LGFC_SetParaStr(oUserData, 100, DBCvt_MyTrim(oForm.Session.Item("LGUserDepNo")))
        Call LGFC_SetParaStr(oUserData, 101, DBCvt_MyTrim(oForm.Session.Item("LGUserNo")))
        Call LGFC_SetParaStr(oUserData, 102, DBCvt_MyTrim(oForm.Session.Item("LGUserPortNo")))
        Call LGFC_SetParaStr(oUserData, 103, DBCvt_MyTrim(oForm.Session.Item("LGDepCompanyNo")))
        Call LGFC_SetParaStr(oUserData, 104, DBCvt_MyTrim(oForm.Session.Item("LGUserCompanyNo")))
        Call LGFC_SetParaStr(oUserData, 105, DBCvt_MyTrim(oForm.Session.Item("LGUserFlowCode")))
        Call LGFC_SetParaStr(oUserData, 106, DBCvt_MyTrim(oForm.Session.Item("LGUserClassNo")))
        Call LGFC_SetParaStr(oUserData, 107, DBCvt_MyTrim(oForm.Session.Item("LGUserContactNo")))
        Call LGFC_SetParaStr(oUserData, 108, DBCvt_MyTrim(oForm.Session.Item("LGUserDepStdCode")))
        Call LGFC_SetParaStr(oUserData, 109, DBCvt_MyTrim(oForm.Session.Item("LGLoginTime")))
        Call LGFC_SetParaStr(oUserData, 110, DBCvt_MyTrim(oForm.Session.Item("LGUserWareHouseNo")))
        Call LGFC_SetParaStr(oUserData, 111, DBCvt_MyTrim(oForm.Session.Item("LGUserSectionNo")))
        Call LGFC_SetParaStr(oUserData, 112, DBCvt_MyTrim(oForm.Session.Item("LGSwitchDepNo")))
        Call LGFC_SetParaStr(oUserData, 113, DBCvt_MyTrim(oForm.Session.Item("LGUserTMSSiteNo")))

        Call LGFC_SetParaStr(oUserData, 200, DBCvt_MyTrim(oForm.Session.Item("LGLoginPage")))

        Call LGFC_SetParaStr(oUserData, 120, DBCvt_MyTrim(oForm.Session.Item("LGHWCode")))
        Call LGFC_SetParaInt(oUserData, 120, DBCvt_MyVal(oForm.Session.Item("LGParalelType")))
        Call LGFC_SetParaInt(oUserData, 200, DBCvt_MyVal(oForm.Session.Item("LGAppType")))

        ' Integer slot 100 holds the Session language. On the way back, G_WriteToLoginInfo writes
        ' LGLanguage from its lLanguage argument instead of this slot.
        Call LGFC_SetParaInt(oUserData, 100, DBCvt_MyVal(oForm.Session.Item("LGLanguage")))
        Call LGFC_SetParaInt(oUserData, 101, DBCvt_MyVal(oForm.Session.Item("LGUserDepBaseCurr")))

        Call LGFC_SetParaInt(oUserData, 1000, DBCvt_MyVal(oForm.Session.Item("LGPreviligeID")))
        Call LGFC_SetParaInt(oUserData, 1500, DBCvt_MyVal(oForm.Session.Item("LGPrvDocValue")))
        Call LGFC_SetParaInt(oUserData, 1501, DBCvt_MyVal(oForm.Session.Item("LGPrvMsgValue")))
        Call LGFC_SetParaInt(oUserData, 1502, DBCvt_MyVal(oForm.Session.Item("LGPrvStatusOBL")))
        Call LGFC_SetParaInt(oUserData, 1503, DBCvt_MyVal(oForm.Session.Item("LGPrvObjType")))
        Call LGFC_SetParaInt(oUserData, 1504, DBCvt_MyVal(oForm.Session.Item("LGPrvLockType")))
        Dim iIndex As Integer
        ' Key LGPrvValueHead<i> maps to integer slot 1100+i, so LGPrvValueHead5 goes to 1105 and
        ' slots 1100–1199 are filled. A missing key converts to 0, but a non-numeric value throws,
        ' and with no handler here the exception reaches the caller's handler.
        For iIndex = 0 To 99
            Call LGFC_SetParaInt(oUserData, 1100 + iIndex, CType(oForm.Session.Item("LGPrvValueHead" & Convert.ToString(iIndex)), Integer))
        Next

    End Function

    '--- 把用户全局数据中当前登录用户的所有信息写回到Session中去
    Public Function G_WriteToLoginInfo(ByRef oForm As System.Web.UI.Page, ByVal lLanguage As Integer, ByVal oUserData As SysUserData) As Boolean
        oForm.Session.Item("LGUserDepNo") = LGFC_GetParaStr(oUserData, 100)
        oForm.Session.Item("LGUserNo") = LGFC_GetParaStr(oUserData, 101)
        oForm.Session.Item("LGUserPortNo") = LGFC_GetParaStr(oUserData, 102)
        oForm.Session.Item("LGDepCompanyNo") = LGFC_GetParaStr(oUserData, 103)
        oForm.Session.Item("LGUserCompanyNo") = LGFC_GetParaStr(oUserData, 104)
        oForm.Session.Item("LGUserFlowCode") = LGFC_GetParaStr(oUserData, 105)
        oForm.Session.Item("LGUserClassNo") = LGFC_GetParaStr(oUserData, 106)
        oForm.Session.Item("LGUserContactNo") = LGFC_GetParaStr(oUserData, 107)
        oForm.Session.Item("LGUserDepStdCode") = LGFC_GetParaStr(oUserData, 108)
        oForm.Session.Item("LGLoginTime") = LGFC_GetParaStr(oUserData, 109)
        oForm.Session.Item("LGUserWareHouseNo") = LGFC_GetParaStr(oUserData, 110)
        oForm.Session.Item("LGUserSectionNo") = LGFC_GetParaStr(oUserData, 111)
        oForm.Session.Item("LGSwitchDepNo") = LGFC_GetParaStr(oUserData, 112)
        oForm.Session.Item("LGUserTMSSiteNo") = LGFC_GetParaStr(oUserData, 113)

        oForm.Session.Item("LGLoginPage") = LGFC_GetParaStr(oUserData, 200)

        oForm.Session.Item("LGHWCode") = LGFC_GetParaStr(oUserData, 120)
        oForm.Session.Item("LGParalelType") = LGFC_GetParaInt(oUserData, 120)
        ' The language comes from the argument, so callers can change it while the other values go
        ' back unchanged.
        oForm.Session.Item("LGLanguage") = lLanguage

        oForm.Session.Item("LGUserDepBaseCurr") = CType(LGFC_GetParaInt(oUserData, 101), Integer)
        oForm.Session.Item("LGAppType") = CType(LGFC_GetParaInt(oUserData, 200), Integer)

        oForm.Session.Item("LGPreviligeID") = CType(LGFC_GetParaInt(oUserData, 1000), Integer)
        oForm.Session.Item("LGPrvDocValue") = CType(LGFC_GetParaInt(oUserData, 1500), Integer)
        oForm.Session.Item("LGPrvMsgValue") = CType(LGFC_GetParaInt(oUserData, 1501), Integer)
        oForm.Session.Item("LGPrvStatusOBL") = CType(LGFC_GetParaInt(oUserData, 1502), Integer)
        oForm.Session.Item("LGPrvObjType") = CType(LGFC_GetParaInt(oUserData, 1503), Integer)
        oForm.Session.Item("LGPrvLockType") = CType(LGFC_GetParaInt(oUserData, 1504), Integer)

        Dim iIndex As Integer
        ' Uses the same 1100+i mapping as the read side, so a read followed by a write round-trips
        ' all 100 values.
        For iIndex = 0 To 99
            oForm.Session.Item("LGPrvValueHead" & Convert.ToString(iIndex)) = CType(LGFC_GetParaInt(oUserData, 1100 + iIndex), Integer)
        Next

        G_WriteToLoginInfo = True

    End Function


    '=== 运行于application级别的功能函数 ================================================
    '在application级别进行的功能函数全部写在本区内
    Public Sub WebSS_CheckApp(ByVal lType As Integer, ByRef oApp As System.Web.HttpApplicationState, ByVal strSessionID As String)
        On Error GoTo L0

        ' 0 = application start, 1 = session start, 2 = session end, 3 = application end. Any
        ' other value does nothing.
        Select Case lType
            Case 0
                Call RunAppStar(oApp)
            Case 1
                Call RunSessionStar(oApp, strSessionID)
            Case 2
                Call RunSessionEnd(oApp, strSessionID)
            Case 3
                Call RunAppEnd(oApp)
        End Select
        Exit Sub
L0:
        G_WriteDebug("WebSS_CheckApp", "Type=" & lType.ToString & "---" & Err.Description)
    End Sub

    '--- 应用开始时处理函数
    Private Sub RunAppStar(ByRef oApp As System.Web.HttpApplicationState)
        '在这里把所有的Application变量全部封好
        Call WebSub_CheckUserTableValid(oApp)
    End Sub

    '--- 应用结束时处理函数
    Private Sub RunAppEnd(ByRef oApp As System.Web.HttpApplicationState)
        ' Dropping the table discards every tracked session, and the next call to
        ' WebSub_CheckUserTableValid creates an empty one.
        oApp.Item("G_Running") = Nothing
    End Sub

    '--- 登录时处理函数
    Private Sub RunSessionStar(ByRef oApp As System.Web.HttpApplicationState, ByVal strSessionID As String)
        Call WebSub_CheckUserTableValid(oApp)
        '在这里把所有的Application变量全部封好

    End Sub

    '--- 退出或超时时自动处理函数
    Private Sub RunSessionEnd(ByRef oApp As System.Web.HttpApplicationState, ByVal strSessionID As String)
        Dim iRow As Integer

        Dim oRun As DataTable
        Call WebSub_CheckUserTableValid(oApp)

        ' The lock keeps other requests from changing the shared table while rows are removed.
        oApp.Lock()
        oRun = oApp.Item("G_Running")
        If m_bSingleMode = False Then
            ' In parallel mode several rows can carry this session ID. Walking backwards lets
            ' RemoveAt run without shifting rows that have not been checked yet.
            For iRow = oRun.Rows.Count - 1 To 0 Step -1
                If DBCvt_MyTrim(oRun.Rows(iRow).Item("SSID")) = strSessionID Then
                    oRun.Rows.RemoveAt(iRow)
                End If
            Next
        Else
            ' In single mode only the first match is removed. Exit For is needed because the
            ' loop's upper bound was fixed before the removal, so continuing would index past the
            ' last row.
            For iRow = 0 To oRun.Rows.Count - 1
                If DBCvt_MyTrim(oRun.Rows(iRow).Item("SSID")) = strSessionID Then
                    oRun.Rows.RemoveAt(iRow)
                    Exit For
                End If
            Next
        End If
        oApp.Item("G_Running") = oRun
        oApp.UnLock()
    End Sub

    '--- 用户登录
    Public Function RunUserLogin(ByVal G_Connection As System.Data.SqlClient.SqlConnection, ByVal strUserNo As String, ByVal oUserData As SysUserData, ByVal oApp As System.Web.HttpApplicationState, ByVal oSession As System.Web.SessionState.HttpSessionState, ByVal oRequest As System.Web.HttpRequest, ByVal lLanguage As Integer, ByRef strErrorMsg As String) As Boolean
        Dim iRow As Integer
        Dim iRowCount As Integer
        Dim oRun As DataTable
        Dim oRow As DataRow
        Dim strParallel As String
        Dim lMaxOnLine As Integer

        Call WebSub_CheckUserTableValid(oApp)

        oRun = oApp.Item("G_Running")
        ' The count is read before the lock is taken, so it reflects the table just before this
        ' login.
        iRowCount = oRun.Rows.Count
        strParallel = DBSys_GetSystemSetMemory(10000).ToUpper


        lMaxOnLine = 0
        ' lMaxOnLine is set to 0 just above, so only the system setting 10000 being "TTCS"
        ' (compared in upper case) turns on the online limit.
        If strParallel = "TTCS" Or lMaxOnLine = 1 Then   '多机应用时有效
            ' With 10 or more rows already present the login is refused, so at most 10 tracked
            ' rows are allowed while this limit is active.
            If iRowCount >= 10 Then     '>=是因为在LOGIN页面就发生，所以是这个数
                strErrorMsg = DBSys_GetFieldCaption(lLanguage, 6000317)
                ' Falls back to a built-in message when no caption exists for this language.
                If strErrorMsg.Length = 0 Then strErrorMsg = "在线用户数量超过最大允许数量！"
                Return False
            End If
        End If

        Try
            oApp.Lock()
            ' In single mode a user keeps one row. An existing row with the same user number is
            ' taken over and its SSID overwritten, so the older session no longer matches it.
            If m_bSingleMode = True Then '单点登录时，查找是否有可以利用的行
                iRow = WebSS_CheckUserExist(oRun, strUserNo)
                If iRow < 0 Then        '没有存在，加新行
                    oRow = oRun.NewRow
                    oRun.Rows.Add(oRow)
                Else
                    oRow = oRun.Rows(iRow)
                End If
            Else                        '正常并行登录时，直接加一行
                oRow = oRun.NewRow
                oRun.Rows.Add(oRow)
            End If

            oRow.Item("SSID") = oSession.SessionID
            oRow.Item("User") = strUserNo
            ' The display name is the user number, a slash, then the employee text looked up
            ' through G_Connection.
            oRow.Item("UserName") = strUserNo & "/" & MTSvc_GetFieldContent(G_Connection, SysConst.MaintainTypeConstants.rgEmployee, strUserNo)
            oRow.Item("HostAddress") = oRequest.UserHostAddress
            oRow.Item("HostName") = oUserData.G_strPCName
            oRow.Item("RemoteAddr") = oRequest.ServerVariables.Item("REMOTE_ADDR")
            oRow.Item("Platform") = oRequest.Browser.Platform
            oRow.Item("IEType") = oRequest.Browser.Type
            oRow.Item("LoginTime") = Format(Now, "yyyy-MM-dd HH:mm:ss")
            oRow.Item("LoginType") = "0"       '现在应该是认为颜色显示。
            oRow.Item("ClassNo") = oUserData.G_strClassNo
            oApp.Item("G_Running") = oRun
            oApp.UnLock()
        Catch ex As Exception
            ' The lock taken in the Try block is released before logging. The login is still
            ' reported as successful even if filling the row failed.
            oApp.UnLock()
            G_WriteDebug("RunUserLogin", ex.ToString)
            Return True
        End Try
        Return True
    End Function

    '--- 使用单点登录时，查找是否有可以利用的行
    Public Function WebSS_CheckUserExist(ByRef oRun As DataTable, ByVal strUserNo As String) As Integer
        Dim iRow As Integer

        For iRow = 0 To oRun.Rows.Count - 1
            If DBCvt_MyTrim(oRun.Rows(iRow).Item("User")) = strUserNo Then
                Return iRow
            End If
        Next iRow

        Return -1
    End Function

    '--- 如果是单点登录，要检查在其他地方是否登录过
    Private Function WebSub_CheckLoginParallel(ByRef oForm As System.Web.UI.Page, ByVal strUserNo As String, ByRef strErrorMsg As String) As Boolean
        Dim iRow As Integer
        Dim oRun As DataTable
        Dim bLocked As Boolean = False

        Call WebSub_CheckUserTableValid(oForm.Application)
        oRun = oForm.Application.Item("G_Running")

        On Error GoTo L0
        ' Outside the login page an empty user number means the session has expired. On the login
        ' page itself an empty user is allowed through.
        If IsLoginPage(oForm.Request.Url.ToString.ToLower) = False And Len(strUserNo) = 0 Then
            strErrorMsg = "This Session is Time Out, Pls Re-Login!"
            Return False
        End If
        ' A system setting of 8888 under 10011 switches single mode off, and the multi-row paths
        ' elsewhere in this module then apply.
        If DBCvt_MyVal(DBSys_GetSystemSetMemory(10011)) = 8888 Then m_bSingleMode = False
        If m_bSingleMode = True And m_bSingleLogin = True Then
            oForm.Application.Lock()
            bLocked = True
            For iRow = 0 To oRun.Rows.Count - 1
                ' Unlike WebSS_CheckUserExist, this comparison ignores case and does not trim, and
                ' only the first matching row decides the result.
                If UCase(oRun.Rows(iRow).Item("User")) = UCase(strUserNo) Then
                    ' Another session ID on the user's row means the same user is logged in
                    ' elsewhere, so this session is rejected.
                    If oRun.Rows(iRow).Item("SSID") <> oForm.Session.SessionID Then     '必须是同一个SID才行
                        bLocked = False
                        oForm.Application.UnLock()
                        Return False
                    End If
                    bLocked = False
                    oForm.Application.UnLock()
                    Return True
                End If
            Next
            ' bLocked is cleared before every unlock so the error handler does not unlock a second
            ' time.
            bLocked = False
            oForm.Application.UnLock()
        End If
        ' The message is set even though True is returned, so callers must go by the return value,
        ' not by strErrorMsg.
        strErrorMsg = "Error! Can't Find This User's Session!"
        '--- 在没有查到时，认为是允许登录的，因为可能使用的是单点登录
        Return True
L0:
        ' Any error is treated as allowed, after releasing the Application lock if this routine
        ' still held it.
        If bLocked Then oForm.Application.UnLock()
        Return True
    End Function

    ''' <summary>
    ''' Creates the "G_Running" table only when it is missing, with 16 columns. All are strings
    ''' except LoginCount, which is Int32. The other routines index rows by these column names.
    ''' </summary>
    Private Sub WebSub_CheckUserTableValid(ByRef oApp As System.Web.HttpApplicationState)
        Dim oRun As DataTable
        oRun = oApp.Item("G_Running")
        If oRun Is Nothing Then
            oRun = New DataTable

            oRun.Columns.Add("UserName", System.Type.GetType("System.String"))
            oRun.Columns.Add("LoginTime", System.Type.GetType("System.String"))
            oRun.Columns.Add("LoginToNow", System.Type.GetType("System.String"))
            oRun.Columns.Add("LastTime", System.Type.GetType("System.String"))
            oRun.Columns.Add("LastToNow", System.Type.GetType("System.String"))
            oRun.Columns.Add("HostAddress", System.Type.GetType("System.String"))
            oRun.Columns.Add("HostName", System.Type.GetType("System.String"))
            oRun.Columns.Add("RemoteAddr", System.Type.GetType("System.String"))
            oRun.Columns.Add("Platform", System.Type.GetType("System.String"))
            oRun.Columns.Add("IEType", System.Type.GetType("System.String"))
            oRun.Columns.Add("SSID", System.Type.GetType("System.String"))
            oRun.Columns.Add("User", System.Type.GetType("System.String"))
            oRun.Columns.Add("HWID", System.Type.GetType("System.String"))
            oRun.Columns.Add("LoginType", System.Type.GetType("System.String"))
            oRun.Columns.Add("LoginCount", System.Type.GetType("System.Int32"))
            oRun.Columns.Add("ClassNo", System.Type.GetType("System.String"))

            oApp.Item("G_Running") = oRun
        End If
    End Sub

    ''' <summary>
    ''' Stamps the current time on the first row whose User matches strUserNo, ignoring case. When
    ''' parallel rows exist for the same user, only the first is updated. An unknown user leaves the
    ''' table unchanged.
    ''' </summary>
    Public Sub RunUserSetLastTime(ByRef oApp As System.Web.HttpApplicationState, ByVal strUserNo As String)
        Dim iRow As Integer
        Dim iRowCount As Integer
        Dim oRun As DataTable
        Dim oRow As DataRow

        Call WebSub_CheckUserTableValid(oApp)

        oRun = oApp.Item("G_Running")
        iRowCount = oRun.Rows.Count()

        Try
            oApp.Lock()
            For iRow = 0 To oRun.Rows.Count - 1
                If UCase(oRun.Rows(iRow).Item("User")) = UCase(strUserNo) Then
                    oRow = oRun.Rows(iRow)
                    oRow.Item("LastTime") = Format(Now, "yyyy-MM-dd HH:mm:ss")
                    Exit For
                End If
            Next
            oApp.Item("G_Running") = oRun
            oApp.UnLock()
        Catch ex As Exception
            ' The lock is released on failure, and the error is logged under the RunUserLogin tag.
            oApp.UnLock()
            G_WriteDebug("RunUserLogin", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Returns "" unless the lowercased URL contains "syslogin". Otherwise Path.GetFileName keeps
    ''' the text after the last slash, for example "syslogin.aspx?x=1", and that text is passed to
    ''' FC_SeperateGetItem with item 1 and separator "?".
    ''' </summary>
    Public Function URLGetLoginPage(ByRef oForm As System.Web.UI.Page) As String
        Dim strPath As String       '文件名
        Dim strURL As String        '全路径
        strURL = oForm.Request.Url.ToString.ToLower

        URLGetLoginPage = ""
        If InStr(strURL, "syslogin", CompareMethod.Text) > 0 Then
            strPath = System.IO.Path.GetFileName(strURL)
            URLGetLoginPage = FC_SeperateGetItem(strPath, 1, "?")
        End If

    End Function
End Module
