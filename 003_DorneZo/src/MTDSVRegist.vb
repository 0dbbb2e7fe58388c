' Handles accounts in the MTDSVRegist table on top of an inherited data object: checking whether a
' login name is taken, creating the account, changing its password and recording customer detail
' changes. Database work goes through the inherited G_objService, and user text is passed through
' SB_FormatSQLString before being placed into SQL. Each public operation returns False on failure
' and leaves the reason in ErrorMessage. Passwords always go through the same Sys_GetSysPara call
' before being stored or compared, so registration and password change must keep identical
' arguments.
Imports System.Web
Imports AWFinMain
Imports CalvoBex

Imports System.Web.Mail
Imports System.Net.Mail
Imports System.Web.HttpContext
Imports System.Web.UI.Page
Imports CargoWeb.Commons

Imports System.Security.Cryptography

Public Class MTDSVRegist
    Inherits LanleTec.MTDSVRegist
    ''' <summary>
    ''' Set whenever an operation below returns False and never cleared on success, so it can still
    ''' hold an earlier failure's message.
    ''' </summary>
    Private strErrorMsg As String

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' 检查用户名是否已存在
    ''' </summary>
    ''' <returns> </returns>
    ''' <remarks></remarks>
    Public Function CheckExist(ByVal strRegistNo As String) As Boolean
        Dim oTable As New DataTable
        Dim strMySql As String
        strMySql = "select * from MTDSVRegist where RegistNo='" & G_objService.SB_FormatSQLString(strRegistNo) & "' and ValidFlag =1 "

        oTable = G_objService.DB_ExecSelectSQLTable(strMySql)
        ' True means the name is free: any row with this RegistNo and ValidFlag 1 makes it return
        ' False, while rows with other ValidFlag values do not block reuse.
        If oTable.Rows.Count >= 1 Then
            strErrorMsg = "用户名已存在"
            Return False
        End If
        Return True
    End Function

    Public Function DoRegist(ByVal strRegistNo As String, ByVal strPassword As String, _
        ByVal CustomerName As String, ByVal strUserName As String, ByVal strMobil As String, ByVal strEmail As String) As Boolean

        If CheckExist(strRegistNo) = False Then
            strErrorMsg = "用户名已存在"
            Return False
        End If
        ' The object is reset and given the add status before any field is filled; SaveToDB then
        ' writes the values set below.
        ClearData()
        Me.ObjStatus = SysConst.SysObjStatusConstants.STATUS_ADD

        Me.RegistNo = strRegistNo
        Me.Password = Me.G_objService.Sys_GetSysPara(8888, 0, strPassword) ' 密码加密
        Me.CustomerName = CustomerName
        ' An unknown customer name leaves CustomerNo as an empty string instead of failing the
        ' registration.
        Me.CustomerNo = GetObjectNoByNameC(CustomerName)
        Me.UserName = strUserName
        Me.Mobil = strMobil
        Me.Email = strEmail
        Me.ValidFlag = 1
        Me.CreateDate = Now()


        If SaveToDB() = False Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' 更新密码
    ''' </summary>
    ''' <param name="lMTDSVRegistID"></param>
    ''' <param name="strPwdOld"></param>
    ''' <param name="strPwdNew"></param>
    ''' <param name="strPwdNewS"></param>
    ''' <returns> </returns>
    ''' <remarks></remarks>
    Public Function DoUpdatePwd(ByVal lMTDSVRegistID As Integer, ByVal strPwdOld As String, _
            ByVal strPwdNew As String, ByVal strPwdNewS As String) As Boolean

        Dim rsSource As ADODB.Recordset
        Dim strMySql As String
        ' Only negative IDs are rejected here; zero passes and then ends with the wrong-password
        ' message if no row has that ID.
        If lMTDSVRegistID < 0 Then
            strErrorMsg = "MTDSVRegistID错误"
            Return False
        End If

        ' These checks compare the raw texts before any database access, so for example an empty
        ' old password with an empty new one is refused as identical.
        If strPwdOld = strPwdNew Then
            strErrorMsg = "新密码不能与原密码一致!"
            Return False
        End If
        If strPwdNew <> strPwdNewS Then
            strErrorMsg = "确认密码和新密码必须一致!"
            Return False
        End If

        ' The old password is checked by transforming it and matching the stored value for this
        ' ID; a wrong password and an unknown ID give the same message, and only a match leads to
        ' the update and the debug entry.
        strMySql = "select MTDSVRegistID from MTDSVRegist where MTDSVRegistID=" & lMTDSVRegistID & " and [Password]='" & G_objService.SB_FormatSQLString(Me.G_objService.Sys_GetSysPara(8888, 0, strPwdOld)) & "'"
        rsSource = Me.G_objService.DB_ExecSelectSQL(strMySql)

        If Not rsSource.EOF Then
            G_objService.DB_ExecUpdateSQL("update MTDSVRegist set [Password]='" & G_objService.SB_FormatSQLString(Me.G_objService.Sys_GetSysPara(8888, 0, strPwdNew)) & "' where MTDSVRegistID=" & lMTDSVRegistID & "")
            G_objService.Sys_WriteDebug("修改密码", "MTDSVRegistID:" & lMTDSVRegistID & "_于" & Now() & "修改了密码")

        Else
            strErrorMsg = "原密码输入有误!"
            Return False

        End If


        Return True
    End Function
    ''' <summary>
    ''' 客户信息修改
    ''' </summary>
    ''' <param name="lMTDSVRegistID"></param>
    ''' <param name="strUpCustomerName"></param>
    ''' <param name="strUpMobil"></param>
    ''' <param name="strUpEmail"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DoUpdateUser(ByVal lMTDSVRegistID As Integer, ByVal strUpCustomerName As String, _
            ByVal strUpMobil As String, ByVal strUpEmail As String) As Boolean
        Dim rsSource As ADODB.Recordset
        Dim strMySql As String
        If lMTDSVRegistID < 0 Then
            strErrorMsg = "MTDSVRegistID错误"
            Return False
        End If

        ' Only the ID's existence is checked, with no ValidFlag filter.
        strMySql = "select MTDSVRegistID from MTDSVRegist where MTDSVRegistID='" & lMTDSVRegistID & "'"

        rsSource = Me.G_objService.DB_ExecSelectSQL(strMySql)
        If rsSource.EOF = False Then
            ' New values go into the Up columns with UpFlag set to 1; CustomerName, Mobil and
            ' Email themselves are not changed.
            G_objService.DB_ExecUpdateSQL("update MTDSVRegist set UpCustomerName='" & G_objService.SB_FormatSQLString(strUpCustomerName) _
             & "',UpMobil='" & G_objService.SB_FormatSQLString(strUpMobil) & "',UpEmail='" & G_objService.SB_FormatSQLString(strUpEmail) & "',UpFlag=1 where  MTDSVRegistID=" & lMTDSVRegistID & "")

        Else
            strErrorMsg = "数据错误"
            Return False

        End If

        Return True
    End Function
    ''' <summary>
    ''' 通过CustomerName获取CustomerNo
    ''' </summary>
    ''' <param name="strNameC"></param>
    ''' <returns> </returns>
    ''' <remarks></remarks>
    Function GetObjectNoByNameC(ByVal strNameC As Object) As String
        Dim rsResult As ADODB.Recordset
        Dim strMySql As String
        Dim strMyObjectNo As String = ""

        ' The input is trimmed on both sides and CR LF pairs are removed from the stored name
        ' before comparing, so a stored name ending in a line break still matches; only ValidFlag
        ' 1 rows count.
        strMySql = "Select ObjectNo from " & "MTObject" _
                  & " Where replace(ObjectNameC,CHAR(13)+char(10),'')='" & G_objService.SB_FormatSQLString(LTrim(RTrim(strNameC))) & "'  and ValidFlag =1 "
        rsResult = G_objService.DB_ExecSelectSQL(strMySql)
        ' If several rows match, the first one returned is used; with no match the result is an
        ' empty string.
        If rsResult.EOF = False Then
            strMyObjectNo = G_objService.SB_MyTrim(rsResult.Fields("ObjectNo").Value)
        End If

        Return strMyObjectNo

    End Function
End Class
