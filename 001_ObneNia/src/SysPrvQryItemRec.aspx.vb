' Edits one privilege item record. On the first request the page loads the record for the
' inherited key and copies its fields into the form, or it shows an empty form for a new item. On
' save it copies the form back and writes the record through the same object. ShowFrObj and
' SaveToObj cover the same eleven properties, so a field added to one must also be added to the
' other.
Imports System.Web.UI.WebControls
Imports CalvoBex
Imports Fennoza.AWSysPrevlige

Partial Public Class SysPrvQryItemRec
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' This object is created again with each page instance, so it keeps no data between requests.
    ''' </summary>
    Public oSysPreviligeItem As New SysPreviligeItem
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        oSysPreviligeItem.SetService(G_objService)
        If Not IsPostBack Then
            ' A positive key means an existing record. Zero or a negative key is treated as a new
            ' item, and the form shows the values of the empty object.
            If (m_lKeyID > 0) Then
                If oSysPreviligeItem.LoadFromDB(m_lKeyID) Then
                    ShowFrObj()
                Else
                    ' If the load fails, the message is stored for the page and also written
                    ' straight into the response, and the form is not filled.
                    m_strErrorMsg = "Load Data Error!" + oSysPreviligeItem.ErrorMessage
                    Response.Write(oSysPreviligeItem.ErrorMessage)
                End If
            Else
                '新增   
                ShowFrObj()
            End If
        Else
        End If
        '设置图像按钮
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
        ' This runs on every request, postbacks included, so any text posted in this box is
        ' replaced by the fixed placeholder list.
        txtPrvValue.Value = SubMakePrvDesc()
    End Sub
    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        Dim bRet As Boolean
        If (m_lKeyID > 0) Then
            ' The record is reloaded before SaveToObj so that properties the form does not cover
            ' keep their stored values.
            bRet = oSysPreviligeItem.LoadFromDB(m_lKeyID)
            If (bRet = True) Then
                SaveToObj()
                bRet = oSysPreviligeItem.SaveToDB()
                If (bRet = True) Then
                    ViewState("VS_ObjStatus") = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Old
                Else
                    ' Each error text appends the object's own ErrorMessage; this one also starts
                    ' with the object status.
                    m_strErrorMsg = "objStatus=" + Convert.ToString(oSysPreviligeItem.ObjStatus) + "Save Data Error!" + oSysPreviligeItem.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" + oSysPreviligeItem.ErrorMessage + "Key=" + CStr(m_lKeyID)
            End If
        Else
            SaveToObj()
            bRet = oSysPreviligeItem.SaveToDB()
            If (bRet = True) Then
                ' For a new item, the PrvItemIndex is passed to PageAfterSaveInit as text, with an
                ' empty string and zero as the other arguments.
                PageAfterSaveInit(CStr(oSysPreviligeItem.PrvItemIndex), "", 0)
            Else
                m_strErrorMsg = "Save Data Error!" + oSysPreviligeItem.ErrorMessage
            End If
        End If
    End Sub
    Private Sub ShowFrObj()
        nmPrvItemIndex.Value = oSysPreviligeItem.PrvItemIndex
        txtDescription.Value = oSysPreviligeItem.Description
        nmDBFieldIndex.Value = oSysPreviligeItem.DBFieldIndex
        nmFormListIndex.Value = oSysPreviligeItem.FormListIndex
        ctValidFlag.Value = oSysPreviligeItem.ValidFlag
        txtPrvTableName.Value = oSysPreviligeItem.PrvTableName
        txtPrvFieldName.Value = oSysPreviligeItem.PrvFieldName
        ctPrvFieldType.Value = oSysPreviligeItem.PrvFieldType
        ctDefOperator.Value = oSysPreviligeItem.DefOperator
        txtDefValue.Value = oSysPreviligeItem.DefValue
        txtDefSQL.Value = oSysPreviligeItem.DefSQL
    End Sub
    Private Sub SaveToObj()
        ' CInt needs numeric text in these three boxes; text that cannot be converted raises an
        ' exception before SaveToDB is reached.
        oSysPreviligeItem.PrvItemIndex = CInt(nmPrvItemIndex.Value)
        oSysPreviligeItem.Description = txtDescription.Value
        oSysPreviligeItem.DBFieldIndex = CInt(nmDBFieldIndex.Value)
        oSysPreviligeItem.FormListIndex = CInt(nmFormListIndex.Value)
        oSysPreviligeItem.ValidFlag = ctValidFlag.Value
        oSysPreviligeItem.PrvTableName = txtPrvTableName.Value
        oSysPreviligeItem.PrvFieldName = txtPrvFieldName.Value
        oSysPreviligeItem.PrvFieldType = ctPrvFieldType.Value
        oSysPreviligeItem.DefOperator = ctDefOperator.Value
        oSysPreviligeItem.DefValue = txtDefValue.Value
        oSysPreviligeItem.DefSQL = txtDefSQL.Value
    End Sub
    Private Function SubMakePrvDesc() As String
        Dim sPrvDesc As String
        ' Each line holds a token, then tabs, then its Chinese description, and lines are joined
        ' by vbCrLf. Longer tokens get one tab instead of two to keep the columns aligned:
        ' @CurrDate@ is followed by two tabs, while @CurrUserCompany@ is followed by one.
        sPrvDesc = "@CurrDate@" & vbTab & vbTab & "当前日期" & vbCrLf
        sPrvDesc = sPrvDesc & "@CurrDep@" & vbTab & vbTab & "当前登录用户所属的分公司" & vbCrLf
        sPrvDesc = sPrvDesc & "@CurrUser@" & vbTab & vbTab & "当前登录用户" & vbCrLf
        sPrvDesc = sPrvDesc & "@CurrUserCompany@" & vbTab & "当前登录用户的所属公司" & vbCrLf
        sPrvDesc = sPrvDesc & "@CurrWH@" & vbTab & vbTab & "当前用户所属的仓库" & vbCrLf
        sPrvDesc = sPrvDesc & "@CurrDocLvl@" & vbTab & vbTab & "当前用户DocLevle" & vbCrLf
        sPrvDesc = sPrvDesc & "@CurrMsgLvl@" & vbTab & vbTab & "当前用户MsgLevle" & vbCrLf
        sPrvDesc = sPrvDesc & "@CurrSection@" & vbTab & vbTab & "当前用户所属部门" & vbCrLf
        sPrvDesc = sPrvDesc & "@CurrCity@" & vbTab & vbTab & "当前用户所在城市" & vbCrLf
        sPrvDesc = sPrvDesc & "@CurrClassNo@" & vbTab & vbTab & "当前用户的ClassNo" & vbCrLf
        sPrvDesc = sPrvDesc & "@CurrUserFlowCode@" & vbTab & "当前用户的流水号头" & vbCrLf
        sPrvDesc = sPrvDesc & "@CurrContactNo@" & vbTab & vbTab & "当前用户的对应的联系人编号" & vbCrLf
        sPrvDesc = sPrvDesc & "@CurrTMSSiteNo@" & vbTab & vbTab & "当前用户的所在站点（动态，初始=当前用户所在城市）" & vbCrLf
        sPrvDesc = sPrvDesc & "@CurrDepCompanyNo@" & vbTab & "当前用户所属分公司对应的业务对象" & vbCrLf
        sPrvDesc = sPrvDesc & "@CurrUserDepStdCode@" & vbTab & "当前用户所属分公司的StandarCode" & vbCrLf
        sPrvDesc = sPrvDesc & "@CurrUserDepPortNo@" & vbTab & "当前用户所属分公司对应的港口编号" & vbCrLf
        sPrvDesc = sPrvDesc & "@CurrPrvID@" & vbTab & vbTab & "当前用户的PreviligeID" & vbCrLf
        sPrvDesc = sPrvDesc & "@CurrPrvDoc@" & vbTab & vbTab & "当前用户的PrvDoc" & vbCrLf
        sPrvDesc = sPrvDesc & "@CurrPrvMsg@" & vbTab & vbTab & "当前用户的PrvMsg" & vbCrLf
        ' The last entry shows a token that takes an argument, here minus seven days, and has no
        ' trailing line break.
        sPrvDesc = sPrvDesc & "@DateAdd@(-7)" & vbTab & vbTab & "当前日期加减天数"
        Return sPrvDesc
    End Function
End Class
