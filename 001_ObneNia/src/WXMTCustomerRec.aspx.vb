Imports WelraVio
Imports CalvoBex.SysConst
Imports Fennoza.SysInterface
Imports Fennoza.AWSysPrevlige
''' <summary>
''' Creates or edits one WXMTCustomer record holding customer number, type, name, validity, app
''' credentials, URLs and mail settings. On first load it fills the form from the object, loading it
''' by m_lKeyID when that is positive and otherwise leaving it at its defaults. The save button
''' copies the form values back onto the object and writes them. ShowFrObj and SaveToObj mirror each
''' other field by field, so a new field needs a control and a line in both.
''' </summary>
Public Class WXMTCustomerRec
    Inherits SysPageBase
    ''' <summary>
    ''' Built anew on each request, so it holds no data until LoadFromDB or SaveToObj fills it.
    ''' </summary>
    Public oWXMTCustomer As WXMTCustomer = New WXMTCustomer()
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        oWXMTCustomer.SetService(G_objService)
        If IsPostBack = False Then

            If m_lKeyID > 0 Then
                If oWXMTCustomer.LoadFromDB(m_lKeyID) Then
                    ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" & oWXMTCustomer.ErrorMessage
                    ' The error text is also written straight into the response.
                    Response.Write(oWXMTCustomer.ErrorMessage)
                End If
            Else
                ShowFrObj()
            End If

        Else

        End If
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
        ' Runs on every request, after the captions are set, passing the object to
        ' PageChkPrvObject.
        PrvCheck()

    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        If m_lKeyID > 0 Then
            ' Reloads the stored record first, so the form values overlay current data and any
            ' property not on the form keeps its stored value.
            If oWXMTCustomer.LoadFromDB(m_lKeyID) Then
                SaveToObj()
                If oWXMTCustomer.SaveToDB() Then
                    ' Marks the page as saved in view state; a failed save keeps the previous
                    ' status and reports ObjStatus instead.
                    ViewState("VS_ObjStatus") = SysObjStatusConstants.SaveStatus
                Else
                    m_strErrorMsg = "objStatus=" & Convert.ToString(oWXMTCustomer.ObjStatus) & "Save Data Error!" & oWXMTCustomer.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oWXMTCustomer.ErrorMessage & "Key=" & m_lKeyID
            End If
        Else
            SaveToObj()
            If oWXMTCustomer.SaveToDB() Then
                ' A new record passes the WXCustomerID that the object holds after saving to
                ' PageAfterSaveInit.
                PageAfterSaveInit(oWXMTCustomer.WXCustomerID, "", 0)
            Else
                m_strErrorMsg = "Save Data Error!" & oWXMTCustomer.ErrorMessage
            End If
        End If
    End Sub


    Private Sub ShowFrObj()
        Me.mtCustomerNo.Value = oWXMTCustomer.CustomerNo
        Me.ctCustomerType.Value = oWXMTCustomer.CustomerType
        Me.txtCustomerName.Value = oWXMTCustomer.CustomerName
        Me.ctValidFlag.Value = oWXMTCustomer.ValidFlag
        Me.txtAppID.Value = oWXMTCustomer.AppID
        Me.txtAppSecret.Value = oWXMTCustomer.AppSecret
        Me.txtAppToken.Value = oWXMTCustomer.AppToken
        Me.txtAppEncodingAESKey.Value = oWXMTCustomer.AppEncodingAESKey
        Me.txtAppURL.Value = oWXMTCustomer.AppURL
        Me.txtAppWeiXinID.Value = oWXMTCustomer.AppWeiXinID
        Me.txtAppNote.Value = oWXMTCustomer.AppNote
        Me.txtDataURL.Value = oWXMTCustomer.DataURL
        Me.txtEmailSvr.Value = oWXMTCustomer.EmailSvr
        Me.txtEmailUID.Value = oWXMTCustomer.EmailUID
        Me.txtEmailPWD.Value = oWXMTCustomer.EmailPWD
    End Sub

    ''' <summary>
    ''' Copies every control value onto the object; this must run before SaveToDB, which writes
    ''' whatever the object holds.
    ''' </summary>
    Private Sub SaveToObj()
        oWXMTCustomer.CustomerNo = Me.mtCustomerNo.Value
        oWXMTCustomer.CustomerType = Me.ctCustomerType.Value
        oWXMTCustomer.CustomerName = Me.txtCustomerName.Value
        oWXMTCustomer.ValidFlag = Me.ctValidFlag.Value
        oWXMTCustomer.AppID = Me.txtAppID.Value
        oWXMTCustomer.AppSecret = Me.txtAppSecret.Value
        oWXMTCustomer.AppToken = Me.txtAppToken.Value
        oWXMTCustomer.AppEncodingAESKey = Me.txtAppEncodingAESKey.Value
        oWXMTCustomer.AppURL = Me.txtAppURL.Value
        oWXMTCustomer.AppWeiXinID = Me.txtAppWeiXinID.Value
        oWXMTCustomer.AppNote = Me.txtAppNote.Value
        oWXMTCustomer.DataURL = Me.txtDataURL.Value
        oWXMTCustomer.EmailSvr = Me.txtEmailSvr.Value
        oWXMTCustomer.EmailUID = Me.txtEmailUID.Value
        oWXMTCustomer.EmailPWD = Me.txtEmailPWD.Value
    End Sub

    Private Sub PrvCheck()
        PageChkPrvObject(0, oWXMTCustomer)
    End Sub
End Class
