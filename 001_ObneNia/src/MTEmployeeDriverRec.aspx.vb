Imports Fennoza.AWSysPrevlige
Imports CalvoBex
Public Class MTEmployeeDriverRec
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' The single record object shared by this page's methods: SaveToObj fills it, DoSave loads and
    ''' saves it, and ShowFrObj copies it back into the controls.
    ''' </summary>
    Public oMT As New Fennoza.AWSysPrevlige.MTEmployee
    ''' <summary>
    ''' Sent as the MTType query value when the page is re-initialised after a new record is saved.
    ''' </summary>
    Public lMaintainType As CalvoBex.SysConst.MaintainTypeConstants
    Private strLicenseCode As String = ""

    Public Sub New()
        AddHandler Load, AddressOf Page_Load
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oMT.SetService(G_objService)
        Dim strKey As String = G_objService.SB_MyTrim(Request("MainKey"))
        lMaintainType = CType(CInt(G_objService.SB_MyVal(Request("MTType"))), CalvoBex.SysConst.MaintainTypeConstants)
        If Not IsPostBack Then
            If strKey.Length > 0 Then
                If oMT.LoadFromDB(strKey) Then ShowFrObj() Else m_strErrorMsg = "Load Data Error!" & oMT.ErrorMessage
            Else
                oMT.ValidFlag = 1
                ShowFrObj()
            End If
            PrvCheck()
        End If
    End Sub

    ''' <summary>
    ''' Checks run in order and stop at the first failure, department number first and then employee
    ''' number, so DoSave runs only when both are non-empty.
    ''' </summary>
    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        If mtDepartmentNo.Value.Length = 0 Then
            ' The alert text for a missing department is a field caption looked up by number, not
            ' a literal.
            m_strErrorMsg = G_objService.DB_GetFieldCaption(50261100)
            Response.Write("<script >alert('" & m_strErrorMsg & "');</script>")
            Exit Sub
        End If
        If txtEmployeeNo.Value.Length <= 0 Then
            Response.Write("<script >alert('职工编号不能为空！');</script>")
            Exit Sub
        End If
        DoSave()

    End Sub

    Private Function DoSave() As Boolean
        Dim strMainKey As String
        Dim bResult As Boolean
        ' A non-empty trimmed MainKey request value selects update mode, and an empty one selects
        ' create mode.
        strMainKey = G_objService.SB_MyTrim(Request("MainKey"))
        If strMainKey.Length > 0 Then
            ' The stored record is loaded before the form values are copied over it; if the load
            ' fails, nothing is saved and the alert shows the key.
            bResult = oMT.LoadFromDB(strMainKey)
            If bResult = True Then
                SaveToObj()
                bResult = oMT.SaveToDB()
                If bResult = True Then

                Else
                    m_strErrorMsg = "Save Data Error!" & oMT.ErrorMessage
                    ' Encoding keeps quotes or line breaks in the error text from breaking the
                    ' inline script.
                    Response.Write("<script >alert('" & System.Web.HttpUtility.JavaScriptStringEncode(m_strErrorMsg) & "');</script>")
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oMT.ErrorMessage & "Key=" & Convert.ToString(strMainKey)
                Response.Write("<script >alert('" & System.Web.HttpUtility.JavaScriptStringEncode(m_strErrorMsg) & "');</script>")
            End If
        Else
            SaveToObj()
            ' The fixed employee and user types are set after SaveToObj, so form values cannot
            ' change them for a new record.
            oMT.EmployeeType = CalvoBex.SysConst.EmployeeType_Constants.Cst_StorageEmployee
            oMT.UserType = CalvoBex.SysConst.MTCusUserType_Constants.Cst_Driver
            bResult = oMT.SaveToDB()
            If bResult = True Then
                Response.Write("<script >alert('保存成功！');</script>")
                ' The new employee number is passed as the record key so the page reloads that
                ' record in its frame.
                PageAfterSaveInit(oMT.EmployeeNo, "&MTType=" & CInt(lMaintainType).ToString, CalvoBex.SysConst.PageLinkCallBackType.LoadDataToFrame)
            Else
                m_strErrorMsg = "Save Data Error!" & oMT.ErrorMessage
                Response.Write("<script >alert('" & System.Web.HttpUtility.JavaScriptStringEncode(m_strErrorMsg) & "');</script>")
            End If
        End If

    End Function

    Private Sub ShowFrObj()
        txtEmployeeNo.Value = oMT.EmployeeNo
        ctValidFlag.Value = oMT.ValidFlag
        txtEmployeeNameC.Value = oMT.EmployeeNameC
        txtEmployeeNameE.Value = oMT.EmployeeNameE

        txtRemberCode.Value = oMT.RemberCode
        txtMobile.Value = oMT.Mobile
        txtTel.Value = oMT.Tel
        txtEMail.Value = oMT.EMail
        mtClassNo.Value = oMT.ClassNo
        txtIDCode.Value = oMT.IDCode
        mtMTCustomerNo.Value = oMT.MTCustomerNo
        txtStandarCode.Value = oMT.StandarCode
        mtDepartmentNo.Value = oMT.DepartmentNo
    End Sub

    ''' <summary>
    ''' Copies each input control into oMT, the reverse of ShowFrObj; both save paths call it just
    ''' before SaveToDB.
    ''' </summary>
    Private Sub SaveToObj()
        oMT.EmployeeNo = txtEmployeeNo.Value
        oMT.ValidFlag = ctValidFlag.Value
        oMT.EmployeeNameC = txtEmployeeNameC.Value
        oMT.EmployeeNameE = txtEmployeeNameE.Value

        oMT.RemberCode = txtRemberCode.Value
        oMT.Mobile = txtMobile.Value
        oMT.Tel = txtTel.Value
        oMT.EMail = txtEMail.Value
        oMT.ClassNo = mtClassNo.Value
        oMT.IDCode = txtIDCode.Value
        oMT.MTCustomerNo = mtMTCustomerNo.Value
        oMT.StandarCode = txtStandarCode.Value
        oMT.DepartmentNo = mtDepartmentNo.Value

    End Sub

    Private Sub PrvCheck()
        ' Both checks use the same number, once with the record object and once for the form.
        PageChkPrvObject(1404, oMT)
        PageChkPrvForm(1404)
    End Sub

End Class
