' Signs a user in against the employee, department and privilege tables, builds encrypted
' auto-login parameter strings and writes user log rows. LGFC_Login checks the user and fills the
' SysUserData object. When a page is given, it also registers the online user and writes the login
' info; only that page path touches Session and Application. All queries use the caller's
' SqlConnection and pass values as parameters.
Option Explicit On
Option Strict Off

Imports System.Data.SqlClient

''' <summary>
''' 用户登录、自动登录参数与用户日志
''' </summary>
Module modLogin

    ''' <summary>
    ''' 用户登录: 按 MTEmployee 检查用户(有效、未锁定、密码/加密密码), 带证书码时须通过证书检查,
    ''' 通过后把用户、部门、权限写入 oUserData, 有页面时登记在线用户并写入 Session
    ''' </summary>
    Public Function LGFC_Login(ByVal oUserData As SysUserData, ByVal G_Connection As SqlConnection, ByVal strUid As String, _
                               ByVal strPwd As String, ByVal lLoginType As Integer, ByRef strErrorMsg As String, _
                               ByRef oForm As System.Web.UI.Page, ByVal strCertCode As String) As Boolean
        Dim oUser As DataRow, oDep As DataRow, oPrv As DataRow
        Dim strCryPwd As String

        strErrorMsg = ""
        ' The user number is trimmed before the lookup. No row means the user does not exist, and
        ' nothing else is checked.
        oUser = SubGetOneRow(G_Connection, "Select * From MTEmployee Where EmployeeNo=@Key", DBCvt_MyTrim(strUid))
        If oUser Is Nothing Then
            strErrorMsg = "用户不存在!"
            Return False
        End If
        strCryPwd = DBCvt_MyTrim(oUser("CryPassword"))
        ' When an encrypted password is stored, only that is compared, with the input encrypted
        ' the same way. The plain Password column is used only when CryPassword is blank.
        If strCryPwd.Length > 0 Then
            If Sys_Encrypt(strPwd, "KEY_ONE_") <> strCryPwd Then strErrorMsg = "密码错误!"
        ElseIf DBCvt_MyTrim(oUser("Password")) <> strPwd Then
            strErrorMsg = "密码错误!"
        End If
        ' Each later check runs only while no message is set, so the user sees the first failure
        ' in this order: password, disabled, locked, certificate.
        If strErrorMsg.Length = 0 And DBCvt_MyVal(oUser("ValidFlag")) <> 1 Then strErrorMsg = "用户已停用!"
        If strErrorMsg.Length = 0 And DBCvt_MyVal(oUser("UserLockType")) > 0 Then strErrorMsg = "用户已锁定!"
        ' The certificate check runs only when a certificate code is supplied. Without one, the
        ' login passes on password and user status alone.
        If strErrorMsg.Length = 0 And strCertCode.Length > 0 Then
            '证书登录: 证书须经注册组件确认
            If Not SysCerCheckSvrValid(G_Connection, lLoginType, DBSys_GetSystemSetMemory(10000), 0, _
                                       DBCvt_MyTrim(oUser("HWCode")), DBCvt_MyTrim(oUser("EmployeeNo")), strCertCode) Then
                strErrorMsg = "证书验证失败!"
            End If
        End If
        If strErrorMsg.Length > 0 Then Return False

        ' A missing department or privilege row is not an error; the related fields of oUserData
        ' are simply left as they were.
        oDep = SubGetOneRow(G_Connection, "Select * From MTDepartment Where DepartmentNo=@Key", DBCvt_MyTrim(oUser("DepartmentNo")))
        oPrv = SubGetOneRow(G_Connection, "Select * From SysPrevilige Where PreviligeID=@Key", CInt(DBCvt_MyVal(oUser("PreviligeID"))))

        With oUserData
            .G_strUserNo = DBCvt_MyTrim(oUser("EmployeeNo"))
            .G_strUserDepNo = DBCvt_MyTrim(oUser("DepartmentNo"))
            ' The switched department starts as the user's own department.
            .G_strSwitchDepNo = .G_strUserDepNo
            .G_strSectionNo = DBCvt_MyTrim(oUser("SectionNo"))
            .G_strClassNo = DBCvt_MyTrim(oUser("ClassNo"))
            .G_strUserFlowCode = DBCvt_MyTrim(oUser("FlowCode"))
            .G_strContactNo = DBCvt_MyTrim(oUser("ContactNo"))
            .G_strUserCompanyNo = DBCvt_MyTrim(oUser("MTCustomerNo"))
            .G_strUserWareHouseNo = DBCvt_MyTrim(oUser("WareHouseNo"))
            .G_strTMSSiteNo = DBCvt_MyTrim(oUser("TMSSiteNo"))
            .G_strDBHWIKeyCode = DBCvt_MyTrim(oUser("HWCode"))
            .G_strDBHWNCCode = DBCvt_MyTrim(oUser("HWSubCode"))
            .G_lParalelType = DBCvt_MyVal(oUser("ParallelType"))
            .G_strLoginTime = Format(Now, "yyyy-MM-dd HH:mm:ss")
            .G_lAppType = lLoginType
            .G_lPreviligeID = DBCvt_MyVal(oUser("PreviligeID"))
            If Not oDep Is Nothing Then
                .G_strUserDepPortNo = DBCvt_MyTrim(oDep("LocatePortNo"))
                .G_strDepCompanyNo = DBCvt_MyTrim(oDep("CompanyNo"))
                .G_strUserDepStdCode = DBCvt_MyTrim(oDep("StandarCode"))
                .G_lBaseCurrType = DBCvt_MyVal(oDep("BaseCurrType"))
            End If
            If Not oPrv Is Nothing Then
                .G_lPrvDoc = DBCvt_MyVal(oPrv("DocumentLevel"))
                .G_lPrvMsg = DBCvt_MyVal(oPrv("MessageLevel"))
                .G_lPrvStatusOBL = DBCvt_MyVal(oPrv("OBLStatusLevel"))
                .G_lPrvObjType = DBCvt_MyVal(oPrv("ObjTypePrv"))
                ' Element i takes the (i+1)th comma-separated item of PrvChar, so "3,0,7" puts 3,
                ' 0 and 7 into the first three elements.
                For i As Integer = 0 To UBound(.G_lArrPrvValue)
                    .G_lArrPrvValue(i) = DBCvt_MyVal(FC_SeperateGetItem(DBCvt_MyTrim(oPrv("PrvChar")), i + 1, ","))
                Next
            End If
        End With

        ' Without a page, the user data is filled but no online registration or login info is
        ' written.
        If Not oForm Is Nothing Then
            oUserData.G_strPCName = oForm.Request.UserHostName
            oUserData.G_strRunIP = oForm.Request.UserHostAddress
            oUserData.G_strLoginPage = URLGetLoginPage(oForm)
            ' If online registration fails, the user number is cleared so the filled object does
            ' not look signed in, and RunUserLogin's message is returned through strErrorMsg.
            If Not RunUserLogin(G_Connection, oUserData.G_strUserNo, oUserData, oForm.Application, oForm.Session, oForm.Request, oUserData.G_lLanguage, strErrorMsg) Then
                oUserData.G_strUserNo = ""
                Return False
            End If
            G_WriteToLoginInfo(oForm, oUserData.G_lLanguage, oUserData)
        End If
        Return True
    End Function

    ''' <summary>
    ''' 自动登录参数: "登录类型,用户,密码,主键,仅本页(1/0),页面" 加密后的串, 由 Sys_GetSysPara(8889) 解开
    ''' </summary>
    Public Function GetAutoLoginPara(ByVal G_Connection As SqlConnection, ByVal lMainKey As Integer, ByVal lLoginType As Integer, _
                                     ByVal strUID As String, ByVal strPwd As String, ByVal bThisPageOnly As Boolean, ByVal strPageName As String) As String
        ' Six fields are joined by commas in a fixed order. Example: type 2, user "U1", password
        ' "pw", key 15, this page only and page "A.aspx" give "2,U1,pw,15,1,A.aspx" before
        ' encryption. The fields are positional, so the order must not change.
        Return Sys_Encrypt(lLoginType.ToString & "," & strUID & "," & strPwd & "," & lMainKey.ToString & "," & _
                           IIf(bThisPageOnly, "1", "0") & "," & strPageName, "KEY_ONE_")
    End Function

    ''' <summary>
    ''' 写用户日志 (SysUserLog)
    ''' </summary>
    Public Function LGFC_WriteToLog(ByVal strUserNo As String, ByVal G_Connection As SqlConnection, ByVal strLog As String, _
                                    ByVal lLogLevelType As Integer, ByVal lMainKeyID As Integer, ByVal lSubKeyID As Integer) As Boolean
        Try
            ' The insert is parameterized, and the connection must already be open, since
            ' ExecuteNonQuery does not open it.
            Using oCmd As New SqlCommand("Insert Into SysUserLog (UserNo,LogDate,LogLevelType,MainKeyID,SubKeyID,LogContent) Values (@UserNo,@LogDate,@LogLevelType,@MainKeyID,@SubKeyID,@LogContent)", G_Connection)
                oCmd.Parameters.AddWithValue("@UserNo", strUserNo)
                oCmd.Parameters.AddWithValue("@LogDate", Now)
                oCmd.Parameters.AddWithValue("@LogLevelType", lLogLevelType)
                oCmd.Parameters.AddWithValue("@MainKeyID", lMainKeyID)
                oCmd.Parameters.AddWithValue("@SubKeyID", lSubKeyID)
                oCmd.Parameters.AddWithValue("@LogContent", strLog)
                oCmd.ExecuteNonQuery()
            End Using
            Return True
        Catch ex As Exception
            ' A failure is logged together with the text that was meant to be written, and False
            ' is returned instead of throwing.
            G_WriteDebug("LGFC_WriteToLog", ex.Message & "------" & strLog)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 韩文版(代码页949): 服务器区域为韩语时返回1
    ''' </summary>
    Public Function JalteRo() As Integer
        ' Follows the current thread's culture, not a stored setting.
        If System.Globalization.CultureInfo.CurrentCulture.TwoLetterISOLanguageName = "ko" Then Return 1
        Return 0
    End Function

    Private Function SubGetOneRow(ByVal G_Connection As SqlConnection, ByVal strSQL As String, ByVal oKey As Object) As DataRow
        Dim oTable As New DataTable
        Using oCmd As New SqlCommand(strSQL, G_Connection)
            oCmd.Parameters.AddWithValue("@Key", oKey)
            Using oAdapter As New SqlDataAdapter(oCmd)
                oAdapter.Fill(oTable)
            End Using
        End Using
        ' Only the first row is used. An empty result gives Nothing, which the login code tests
        ' for.
        If oTable.Rows.Count = 0 Then Return Nothing
        Return oTable.Rows(0)
    End Function

End Module
