Imports CalvoBex.SysConst
Imports CalvoBex.SysCommFun
Imports CalvoBex.SysFileStr
Imports CalvoBex
Imports Fennoza.AWSysPrevlige
Imports Newtonsoft.Json
Public Class SysPrvEditQrySQL
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Holds the filter record for one role and form during this request.
    ''' </summary>
    Public oSysPreviligeQrySQL As New SysPreviligeQrySQL

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        oSysPreviligeQrySQL.SetService(G_objService)

        ' Turns True only when a filter row was found and loaded; otherwise an error message
        ' is set.
        Dim blnorgLoad As Boolean = False
        Dim blnLoadErr As Boolean = False
        Dim NPrvID As Integer = G_objService.SB_MyVal(Request("PrvID"))
        Dim NFormIdx As Integer = G_objService.SB_MyVal(Request("FormIdx"))
        ' Both query values must be positive; a missing or zero PrvID or FormIdx skips the lookup
        ' and ends in the error message.
        If NPrvID > 0 And NFormIdx > 0 Then
            Dim SQLString As String
            ' This lookup runs on every request, before any click handler, but ShowFrObj runs
            ' only on the first request; if several rows match, only the first is read.
            SQLString = "Select PrvPrvQrySQLID From SysPreviligeQrySQL Where FormListIndex=" & NFormIdx & " And PreviligeID=" & NPrvID
            Dim oRst As ADODB.Recordset = G_objService.DB_ExecSelectSQL(SQLString, False)
            If Not oRst.EOF Then
                Dim OKLoad As Boolean
                OKLoad = oSysPreviligeQrySQL.LoadFromDB(oRst.Fields("PrvPrvQrySQLID").Value)
                ' On success the text boxes show the stored filter; on failure the error is kept
                ' and written straight into the response.
                If OKLoad = True Then
                    If Not IsPostBack Then ShowFrObj()
                    blnorgLoad = True
                Else
                    m_strErrorMsg = "Load Data Error!" & oSysPreviligeQrySQL.ErrorMessage : Response.Write(oSysPreviligeQrySQL.ErrorMessage)
                    blnLoadErr = True
                End If
            End If
        End If
        If Not blnorgLoad And Not blnLoadErr Then
            m_strErrorMsg = "未设置对应的检索权限!"
        End If
        ' The placeholder help is rebuilt on every request and is never read back into the record.
        txtPrvValue.Value = SubMakePrvDesc()

        PrvCheck()
    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        ' The save key is m_lKeyID from the page base, not the row found by PrvID and FormIdx in
        ' Page_Load.
        If m_lKeyID > 0 Then
            ' Reloading first keeps stored fields that this form does not edit.
            If oSysPreviligeQrySQL.LoadFromDB(m_lKeyID) Then
                SaveToObj()
                If oSysPreviligeQrySQL.SaveToDB() Then
                    Me.ViewState.Item("VS_ObjStatus") = SysObjStatusConstants.pbkObjStatusUpdate
                Else
                    m_strErrorMsg = "objStatus=" & Convert.ToString(oSysPreviligeQrySQL.ObjStatus) & "Save Data Error!" & oSysPreviligeQrySQL.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oSysPreviligeQrySQL.ErrorMessage & "Key=" & m_lKeyID
            End If
        Else
            SaveToObj()
            If oSysPreviligeQrySQL.SaveToDB() Then
                ' After an insert, the new record's ID is handed to the page base.
                PageAfterSaveInit(oSysPreviligeQrySQL.PrvPrvQrySQLID, "", 0)
            Else
                m_strErrorMsg = "Save Data Error!" & oSysPreviligeQrySQL.ErrorMessage
            End If
        End If
    End Sub
    Private Sub ShowFrObj()
        txtSQLString.Value = oSysPreviligeQrySQL.SQLString
        txtSQLDesc.Value = oSysPreviligeQrySQL.SQLDesc
    End Sub
    Private Sub SaveToObj()
        oSysPreviligeQrySQL.SQLString = txtSQLString.Value
        oSysPreviligeQrySQL.SQLDesc = txtSQLDesc.Value
    End Sub
    Private Sub PrvCheck()
        ' Only the object permission check runs here; unlike the detail record page, there is no
        ' form check.
        PageChkPrvObject(0, oSysPreviligeQrySQL)
    End Sub
    ''' <summary>
    ''' 生成权限使用说明
    ''' </summary>
    Private Function SubMakePrvDesc() As String
        ' Each line is a placeholder, tab padding, then a description; longer names such as
        ' @CurrUserCompany@ get one tab instead of two to keep the descriptions in a column.
        Dim sDesc As String = "@CurrDate@" & vbTab & vbTab & "当前日期" & vbCrLf
        sDesc += "@CurrDep@" & vbTab & vbTab & "当前登录用户所属的分公司" & vbCrLf
        sDesc += "@CurrUser@" & vbTab & vbTab & "当前登录用户" & vbCrLf
        sDesc += "@CurrUserCompany@" & vbTab & "当前登录用户的所属公司" & vbCrLf
        sDesc += "@CurrWH@" & vbTab & vbTab & "当前用户所属的仓库" & vbCrLf
        sDesc += "@CurrDocLvl@" & vbTab & vbTab & "当前用户DocLevle" & vbCrLf
        sDesc += "@CurrMsgLvl@" & vbTab & vbTab & "当前用户MsgLevle" & vbCrLf
        sDesc += "@CurrSection@" & vbTab & vbTab & "当前用户所属部门" & vbCrLf
        sDesc += "@CurrCity@" & vbTab & vbTab & "当前用户所在城市" & vbCrLf
        sDesc += "@CurrClassNo@" & vbTab & vbTab & "当前用户的ClassNo" & vbCrLf
        sDesc += "@CurrUserFlowCode@" & vbTab & "当前用户的流水号头" & vbCrLf
        sDesc += "@CurrContactNo@" & vbTab & vbTab & "当前用户的对应的联系人编号" & vbCrLf
        sDesc += "@CurrTMSSiteNo@" & vbTab & vbTab & "当前用户的所在站点（动态，初始=当前用户所在城市）" & vbCrLf
        sDesc += "@CurrDepCompanyNo@" & vbTab & "当前用户所属分公司对应的业务对象" & vbCrLf
        sDesc += "@CurrUserDepStdCode@" & vbTab & "当前用户所属分公司的StandarCode" & vbCrLf
        sDesc += "@CurrUserDepPortNo@" & vbTab & "当前用户所属分公司对应的港口编号" & vbCrLf
        sDesc += "@CurrPrvID@" & vbTab & vbTab & "当前用户的PreviligeID" & vbCrLf
        sDesc += "@CurrPrvDoc@" & vbTab & vbTab & "当前用户的PrvDoc" & vbCrLf
        sDesc += "@CurrPrvMsg@" & vbTab & vbTab & "当前用户的PrvMsg" & vbCrLf
        ' The last entry has no line break; it shows the day-offset form, where the number in
        ' parentheses, such as -7, is added to the current date.
        sDesc += "@DateAdd@(-7)" & vbTab & vbTab & "当前日期加减天数"
        Return (sDesc)
    End Function
End Class
