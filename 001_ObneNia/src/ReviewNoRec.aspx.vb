Imports CalvoBex
Imports CalvoBex.SysConst
Imports CalvoBex.SysFunc
Imports WelraVio
Imports System.Web
''' <summary>
''' Rejects one customer entry, keyed by the trimmed MainKey request value; a rejection needs a
''' non-empty reason, and a successful save is followed by a mail to the entry's maker.
''' </summary>
Public Class ReviewNoRec
    Inherits SysPageBase
#Region " Web Form 设计器生成的代码 "

   

#End Region
    ''' <summary>
    ''' Used only by Page_Load for display; DoSave declares its own local of the same name.
    ''' </summary>
    Private oCRMBase As New SelveLio.CRMBase
    ''' <summary>
    ''' Set to 1 at the end of DoSave when no success script was written, that is, on an empty key
    ''' or a failed load or save.
    ''' </summary>
    Public lok As Integer = 0
    Public strMyTitle As String = ""
    ''' <summary>
    ''' Read again on every request, so DoSave relies on Page_Load having run first in the same
    ''' postback.
    ''' </summary>
    Dim strCRMBaseNo As String = ""
    Public ErrorMessage As String = ""
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' 在此处放置初始化页面的用户代码
        oCRMBase.SetService(G_objService)
        strCRMBaseNo = G_objService.SB_MyTrim(Request("MainKey"))
        strMyTitle = "拒绝审核"
        If Not Page.IsPostBack Then
            If strCRMBaseNo.Length > 0 Then


                If oCRMBase.LoadFromDB(strCRMBaseNo) = True Then
                    txtReviewnote.Value = oCRMBase.Reviewnote
                    ' 2 is the value DoSave writes; a record already at 2 gets an alert and closes
                    ' the dialog through parent.G_DialogClose, skipping the button setup below.
                    If oCRMBase.ReviewFlag = 2 Then
                        Response.Write("<script >alert('该客户已经拒绝，无需再次进行该操作！');parent.G_DialogClose();</script>")
                        Return
                    End If

                Else
                    m_strErrorMsg = "Load Data Error!" & oCRMBase.ErrorMessage
                    Response.Write(oCRMBase.ErrorMessage)
                End If
            Else
                ' With no key the dialog is closed at once.
                Response.Write("<script >alert('请选择有效的客户！');parent.G_DialogClose();</script>")
                Return
            End If
        Else

        End If
        '根据前台参数决定当前按钮的状态
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)

    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        Call DoSave()
    End Sub
    Private Sub DoSave()
        ' The check is an exact match on the empty string, so a reason of only spaces passes.
        If txtReviewnote.Value = "" Then
            Response.Write("<script >alert('请输入拒绝原因！');</script>")
            Return
        End If
        ' This shadows the page-level oCRMBase with a CRMBaseBusiness object loaded fresh for the
        ' save.
        Dim oCRMBase As New SelveLio.CRMBaseBusiness
        Dim lRet As Boolean
        oCRMBase.SetService(G_objService)
        If strCRMBaseNo.Length > 0 Then
            If oCRMBase.LoadFromDB(strCRMBaseNo) = True Then

                oCRMBase.Reviewnote = txtReviewnote.Value
                ' Sets the rejection flag, date and reviewer from login parameter 101.
                oCRMBase.ReviewFlag = 2
                oCRMBase.ReviewDate = Now
                oCRMBase.ReviewPersonNo = G_objService.LG_GetParaStr(101)
                lRet = oCRMBase.SaveToDB()
                If lRet = True Then
                    ' A mail failure does not undo the save; both branches close the dialog and
                    ' return before lok is set.
                    If Me.MakeSenMail(oCRMBase) = False Then
                        Response.Write("<script >alert('保存成功，邮件发送失败！请检查用户邮箱信息！');parent.G_DialogClose();</script>")
                    Else
                        Response.Write("<script >alert('保存成功');parent.G_DialogClose();</script>")

                    End If
                    Return
                Else
                    m_strErrorMsg = "objStatus=" & CStr(oCRMBase.ObjStatus) & "Save Data Error!" & oCRMBase.ErrorMessage

                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oCRMBase.ErrorMessage & "Key=" & strCRMBaseNo
            End If
        Else

        End If
        lok = 1
    End Sub

    Private Function MakeSenMail(ByVal oMyCRMBase As SelveLio.CRMBaseBusiness) As Boolean
        Dim strBackEMail As String
        Dim oDS As DataTable
        Dim strSQL As String
        Dim bStatus As Boolean
        '获取出发邮件部门邮件地址
        strBackEMail = ""
        strSQL = ""
        oDS = Nothing
        ' Single quotes in the maker number are doubled so the SQL string literal stays intact.
        strSQL = "Select EMail from MTEmployee where EmployeeNo='" & Replace(CStr(oMyCRMBase.MakingPersonNo), "'", "''") & "'"
        oDS = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        If oDS.Rows.Count > 0 Then
            strBackEMail = G_objService.SB_MyTrim(oDS.Rows(0).Item("EMail"))
        End If

        ' Falls back to the MARKETING employee's address when the maker has no row or an empty
        ' address.
        If strBackEMail.Length <= 0 Then
            strSQL = "Select EMail from MTEmployee where EmployeeNo='MARKETING'"
            oDS = G_objService.DB_ExecSelectSQLTable(strSQL, False)
            If oDS.Rows.Count > 0 Then
                strBackEMail = G_objService.SB_MyTrim(oDS.Rows(0).Item("EMail"))
            End If
        End If
        bStatus = False
        Try
            bStatus = System.Text.RegularExpressions.Regex.IsMatch(G_objService.SB_MyTrim(strBackEMail), "\w+([-+.]\w+)*@\w+([-.]\w+)*\.\w+([-.]\w+)*")
        Catch ex As System.ArgumentException
            bStatus = False
        End Try
        If bStatus Then
            ' The result of sendMail is not checked; the body joins the trimmed customer name with
            ' the entered reason.
            oMyCRMBase.sendMail("smtp.263.net", "service@mailer.example", "<SMTP_PASSWORD>", "", _
                "service@mailer.example", strBackEMail, "【示例】客户拒绝审核", _
            G_objService.SB_MyTrim(oMyCRMBase.CRMBaseNameC) & "已在CRM系统建立，现因为" & txtReviewnote.Value & "原因拒绝审核，请及时登录CRM系统进行修改", "", False)

        End If
        ' True means only that a well-formed address was found and sendMail was called, not that
        ' delivery succeeded.
        Return bStatus
    End Function

End Class
