Imports System.Web.UI.Page
Imports System.Web
Imports WelraVio.SysWebSvr
Imports CalvoBex.SysConst
Imports SelveLio

Partial Public Class CRMToRenewRec
    Inherits WelraVio.SysPageBase

    Public strPrimaryKey As String
    ''' <summary>
    ''' The agreement object is created anew per request; the original dates needed for the change
    ''' log are carried across postbacks in ViewState instead.
    ''' </summary>
    Public oCRMAgreement As SelveLio.CRMAgreement = New SelveLio.CRMAgreement

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' 在此处放置用户代码以初始化页面
        oCRMAgreement.SetService(Me.G_objService)
        strPrimaryKey = Me.G_objService.SB_MyTrim(Request("MainKey"))

        If Not IsPostBack Then
            ' 首次装入页面
            If Not String.IsNullOrEmpty(strPrimaryKey) Then
                ''查询原协议数据
                If Not oCRMAgreement.LoadFromDB(strPrimaryKey) Then
                    m_strErrorMsg = "加载协议数据时发生意外"
                    Exit Sub
                End If
                ' The dates loaded here become the baseline that MKAccLog compares against after a
                ' save.
                GetView()
            Else
                ''新增
                oCRMAgreement.ValidFlag = 1
            End If

            ShowFromData()
        Else
        End If
    End Sub

    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        If String.IsNullOrEmpty(strPrimaryKey) Then
            oCRMAgreement.MakingDate = DateTime.Now
            oCRMAgreement.MakingPersonNo = G_objService.LG_GetParaStr(101)
        Else
            ''查询原协议数据
            If Not oCRMAgreement.LoadFromDB(strPrimaryKey) Then
                m_strErrorMsg = "加载科目维护时发生意外，保存失败"
                Exit Sub
            End If
        End If

        ' Dates not after 1900-01-01 count as unset and skip the check; the ToFileTime difference
        ' is negative only when the end precedes the begin, so begin on the 10th and end on the
        ' 5th is refused while equal dates pass.
        If dtDeadlineEndDate.Value > CDate("1900-01-01") And dtDeadlineDate.Value > CDate("1900-01-01") Then
            If (dtDeadlineEndDate.Value.ToFileTime - dtDeadlineDate.Value.ToFileTime) < 0 Then
                m_strErrorMsg = "协议截至日期不能小于协议开始日期"
                Exit Sub
            End If
        End If

        If dtDeadlineDate.Value > CDate("1900-01-01") Then
            ' This check runs before SaveToData, so DeadlineEndDate still holds the stored end of
            ' the agreement: with a stored end on the 30th, a new begin on the 29th is refused and
            ' the 30th is accepted.
            If (dtDeadlineDate.Value.ToFileTime - oCRMAgreement.DeadlineEndDate.ToFileTime) < 0 Then
                m_strErrorMsg = "续签合同的开始日期不得早于原合同的截止日期"
                Exit Sub
            End If
        End If

        SaveToData()
        If Not oCRMAgreement.SaveToDB() Then
            ' An empty error message from the object falls back to a generic failure text.
            m_strErrorMsg = If(String.IsNullOrEmpty(oCRMAgreement.ErrorMessage), "保存失败", oCRMAgreement.ErrorMessage)
            Exit Sub
        Else
            MKAccLog()
            ' After logging, a script alert reloads the page with MainKey set to the agreement
            ' number, so the next load runs in edit mode and refreshes the ViewState baseline.
            Response.Write("<script>alert('Save Successfully!');window.location.href='" & System.Web.HttpUtility.JavaScriptStringEncode(Request.Url.GetLeftPart(UriPartial.Path).ToString()) & "?MainKey=" & oCRMAgreement.CRMAgreementNo & "';</script>")
        End If
    End Sub

    Private Sub ShowFromData()
        ''展示数据
        dtDeadlineDate.Value = oCRMAgreement.DeadlineDate
        dtDeadlineEndDate.Value = oCRMAgreement.DeadlineEndDate
    End Sub

    Private Sub SaveToData()
        oCRMAgreement.DeadlineDate = dtDeadlineDate.Value
        oCRMAgreement.DeadlineEndDate = dtDeadlineEndDate.Value
    End Sub

    Private Sub GetView()
        ViewState("DeadlineDate") = oCRMAgreement.DeadlineDate
        ViewState("DeadlineEndDate") = oCRMAgreement.DeadlineEndDate
    End Sub

    Private Sub MKAccLog()

        ' Each date that differs from its ViewState original adds one log entry with the old and
        ' new values; changing only the end date writes a single entry.
        If oCRMAgreement.DeadlineDate <> G_objService.DB_MyDate(ViewState("DeadlineDate")) Then
            CRMAgreement(G_objService, oCRMAgreement.CRMAgreementNo, "协议期限起从：" & G_objService.SB_MyTrim(ViewState("DeadlineDate")) & "修改为：" & CStr(oCRMAgreement.DeadlineDate))
        End If
        If oCRMAgreement.DeadlineEndDate <> G_objService.DB_MyDate(ViewState("DeadlineEndDate")) Then
            CRMAgreement(G_objService, oCRMAgreement.CRMAgreementNo, "协议期限终从：" & G_objService.SB_MyTrim(ViewState("DeadlineEndDate")) & "修改为：" & CStr(oCRMAgreement.DeadlineEndDate))
        End If
    End Sub
    'CRM协议日志: 按协议编号记一条操作日志
    Private Sub CRMAgreement(ByVal G_objService As CalvoBex.SysServer, ByVal strKey As String, ByVal strMsg As String)
        Dim objLog As New LanleTec.SysAccLog
        objLog.SetService(G_objService)
        objLog.ClearData()
        objLog.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
        objLog.MTKeyNo = strKey
        objLog.OperateDate = Now
        objLog.OperatePersonNo = G_objService.LG_GetParaStr(101)
        objLog.OperateNote = strMsg
        objLog.SaveToDB()
    End Sub
End Class
