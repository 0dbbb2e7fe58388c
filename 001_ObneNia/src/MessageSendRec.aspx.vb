Imports CalvoBex.CIMSG

Public Class MessageSendRec
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' The message object is created fresh on every request and is shared by Page_Load,
    ''' SaveMessage, ShowFrObj and SaveToObj. It holds database values only after LoadFromDB or
    ''' SaveToDB has run in the same request.
    ''' </summary>
    Public oMsgMessage As New AWSvcMain.OAMessage
#Region " Web Form 设计器生成的代码 "

    '该项调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Web 窗体设计器要求该方法调用。
        '不要使用代码编辑器修改相关代码。
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' On the first request, an existing key is loaded and shown. A new message instead gets
    ''' defaults: made now by the user from parameter 101, and valid for 7 days from now. The grid,
    ''' button and lock setup after this runs on every request, postbacks included.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        oMsgMessage.SetService(G_objService)
        If (Not Page.IsPostBack) Then
            If (m_lKeyID > 0) Then
                If (oMsgMessage.LoadFromDB(m_lKeyID)) Then
                    ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" & oMsgMessage.ErrorMessage
                    Response.Write(oMsgMessage.ErrorMessage)
                End If
            Else
                oMsgMessage.MakingDate = Now()
                oMsgMessage.MakingPersonNo = G_objService.LG_GetParaStr(101)
                oMsgMessage.ValidFromDate = Now()
                oMsgMessage.ValidToDate = DateAdd(DateInterval.Day, 7, Now())
                ShowFrObj()
            End If
        ElseIf (m_lKeyID > 0) Then
            If (Not oMsgMessage.LoadFromDB(m_lKeyID)) Then
                m_strErrorMsg = "Load Data Error!" & oMsgMessage.ErrorMessage
            End If
        End If

        CtlListView1.DoNewUpdate = 257
        CtlListView2.DoNewUpdate = 257
        ' The filter is built from oMsgMessage as it stands here, and the object is loaded for an
        ' existing key on every request.
        CtlListView1.AttSQL = " And MsgMessage.MessageID=" & oMsgMessage.MessageID.ToString
        CtlListView2.IsMultiGrid = True
        ' The Remove and Add buttons appear only for a message that has been saved and still has
        ' status 0. They call the client-side OnRemove() and OnAdd().
        If (m_lKeyID > 0 And oMsgMessage.MSGStatus = 0) Then
            CtlListView1.AddBtn("BtnRemove", "移除,移除", "OnRemove()", False, 0, False)
            CtlListView2.AddBtn("BtnAdd", "添加,添加", "OnAdd()", False, 0, False)
        End If
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)

        PrvCheck()
        ' Any status above 0 locks the form after the privilege checks have run.
        If (oMsgMessage.MSGStatus > 0) Then
            PageLockForm()
        End If
    End Sub
    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        SaveMessage(False)
    End Sub

    Private Sub BtnSend_ServerClick(sender As Object, e As EventArgs) Handles BtnSend.ServerClick
        SaveMessage(True)
    End Sub

    ''' <summary>
    ''' Sending first requires at least one MsgToPerson row for m_lKeyID. Recipients are stored
    ''' against a saved key, so a message that has never been saved cannot pass this check.
    ''' </summary>
    Private Sub SaveMessage(bSend As Boolean)
        If (bSend) Then
            '需要判断是否有收件人
            Dim ADORs As ADODB.Recordset = G_objService.DB_ExecSelectSQL("Select ToPersonID From MsgToPerson Where MessageID=" & m_lKeyID.ToString, False)
            If (ADORs.EOF) Then
                m_strErrorMsg = "请选择至少一个发送人!"
                Return
            End If
        End If
        If (m_lKeyID > 0) Then
            ' The stored message is reloaded before the form values overwrite it. Fields that
            ' SaveToObj does not set, such as MSGStatus, therefore keep their database values
            ' unless sending sets status 1.
            If (Not oMsgMessage.LoadFromDB(m_lKeyID)) Then
                m_strErrorMsg = "Save Data But Load Error!" & oMsgMessage.ErrorMessage & "Key=" & m_lKeyID
                Exit Sub
            End If
            If (bSend) Then oMsgMessage.MSGStatus = 1

            SaveToObj()

            If (oMsgMessage.SaveToDB()) Then
                ' Marks the page object as updated, so later postbacks treat it as already stored.
                ViewState("VS_ObjStatus") = CalvoBex.SysConst.SysObjStatusConstants.cstObjStatus_Updated
                If (bSend) Then PageLockForm()
            Else
                m_strErrorMsg = "objStatus=" & Convert.ToString(oMsgMessage.ObjStatus) & "Save Data Error!" & oMsgMessage.ErrorMessage
            End If
        Else
            SaveToObj()
            If (bSend) Then oMsgMessage.MSGStatus = 1
            If (oMsgMessage.SaveToDB()) Then
                ' Passes the newly assigned MessageID to the base page, so later requests work on
                ' the saved message.
                PageAfterSaveInit(CStr(oMsgMessage.MessageID), "", 0)
            Else
                m_strErrorMsg = "Save Data Error!" & oMsgMessage.ErrorMessage
            End If
        End If
    End Sub
    Private Sub ShowFrObj()
        mtMakingPersonNo.Value = oMsgMessage.MakingPersonNo
        dtMakingDate.Value = oMsgMessage.MakingDate
        txtSubstract.Value = oMsgMessage.Substract
        txtContent.Value = oMsgMessage.Content
        nmLevelCount.Value = oMsgMessage.LevelCount
        ctMessageType.Value = oMsgMessage.MessageType
        txtMsgNote.Value = oMsgMessage.MsgNote
        txtHTMLLink.Value = oMsgMessage.HTMLLink
        ctValidFlag.Value = oMsgMessage.ValidFlag
        ctAutoDelFlag.Value = oMsgMessage.AutoDelFlag
        ctMSGStatus.Value = oMsgMessage.MSGStatus
        dtValidFromDate.Value = oMsgMessage.ValidFromDate
        dtValidToDate.Value = oMsgMessage.ValidToDate
    End Sub
    Private Sub SaveToObj()
        oMsgMessage.MakingPersonNo = mtMakingPersonNo.Value
        oMsgMessage.MakingDate = dtMakingDate.Value
        oMsgMessage.Substract = txtSubstract.Value
        oMsgMessage.Content = txtContent.Value
        ' CInt throws if the level field holds text that is not numeric.
        oMsgMessage.LevelCount = CInt(nmLevelCount.Value)
        oMsgMessage.MessageType = ctMessageType.Value
        oMsgMessage.ValidToDate = dtValidToDate.Value
        oMsgMessage.MsgNote = txtMsgNote.Value
        oMsgMessage.HTMLLink = txtHTMLLink.Value
        oMsgMessage.ValidFlag = ctValidFlag.Value
        oMsgMessage.AutoDelFlag = ctAutoDelFlag.Value
        oMsgMessage.ValidFromDate = dtValidFromDate.Value
        oMsgMessage.ValidToDate = dtValidToDate.Value
    End Sub
    ''' <summary>
    ''' Object-level and form-level privilege checks both run on every request, before the lock
    ''' check in Page_Load.
    ''' </summary>
    Private Sub PrvCheck()
        PageChkPrvObject(0, oMsgMessage)
        PageChkPrvForm(0)
    End Sub

End Class
