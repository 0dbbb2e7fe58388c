Imports CalvoBex.SysConst
Imports CalvoBex
Imports CalvoBex.Session
Imports WelraVio
Imports WelraVio.CustomControls
''' <summary>
''' Maintains one pallet master record: with a MainKey in the request it loads that record, and
''' without one it proposes a new pallet code. ShowFrObj copies the record's fields into the page
''' controls. On save, SaveToObj copies the control values back and SaveToDB persists them.
''' Page_Load runs on every request before the save click handler, so strKey and the permission
''' checks are in place when saving. On postback nothing is loaded in Page_Load, so the save handler
''' loads the record itself.
''' </summary>
Public Class MTPalletRec
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' A fresh instance is created on every request, so loaded data does not survive between
    ''' postbacks.
    ''' </summary>
    Public oMTPallet As New AWSvcMain.MTPallet
    ''' <summary>
    ''' Holds the trimmed MainKey. An empty key means a new pallet, for both display and save.
    ''' </summary>
    Private strKey As String

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        oMTPallet.SetService(G_objService)
        strKey = G_objService.SB_MyTrim(Request("MainKey"))
        ' On postback no record is loaded or shown, so the posted control values are not
        ' overwritten before BtnSave_ServerClick reads them.
        If Page.IsPostBack = True Then
        ElseIf strKey.Length > 0 Then
            ' On success the controls are filled. On failure the error is kept in m_strErrorMsg
            ' and also written straight into the response.
            If oMTPallet.LoadFromDB(strKey) Then
                ShowFrObj()
            Else
                m_strErrorMsg = "Load Data Error!" & oMTPallet.ErrorMessage
                Response.Write(oMTPallet.ErrorMessage)
            End If
        Else
            ' The proposed code is only displayed. SaveToObj later takes whatever value is left in
            ' txtPalletNo.
            oMTPallet.PalletNo = G_objService.SB_GetNextIndex("MTPallet", "PalletNo", "", "PLT16090001")
            ShowFrObj()
        End If
        ' Button caption and tooltip are set on every request, postbacks included.
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
        m_lInputChkIdx = 50018
        ' Runs after oMTPallet has been loaded or given a new code; on a postback it is still the
        ' unloaded instance.
        PrvCheck()
    End Sub
#Region " Web Form Controls "
    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents nmPltWeight As CustomControls.CtlNumber

    Protected WithEvents nmPltLength As CustomControls.CtlNumber

    Protected WithEvents nmPltWidth As CustomControls.CtlNumber

    Protected WithEvents mtContainerTypeNo As WelraVio.CustomControls.CtlMT
    'NOTE: The following procedure is required by the Web Form Designer
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents BtnSave As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtPalletNo As CustomControls.CtlText
    Protected WithEvents txtPalletNameC As CustomControls.CtlText
    Protected WithEvents txtPalletNameE As CustomControls.CtlText
    Protected WithEvents txtRemberCode As CustomControls.CtlText
    Protected WithEvents ctValidFlag As CustomControls.CtlConst
    Protected WithEvents ctDeleteFlag As CustomControls.CtlConst
    Protected WithEvents txtNote As CustomControls.CtlText
    Protected WithEvents txtStandarCode As CustomControls.CtlText
    Protected WithEvents ctPltStatus As CustomControls.CtlConst
    Protected WithEvents ctPltType As CustomControls.CtlConst
    Protected WithEvents txtPltLength As CustomControls.CtlText
    Protected WithEvents txtPltWidth As CustomControls.CtlText
    Protected WithEvents txtPltWeight As CustomControls.CtlText
    Protected WithEvents txtRF1Code As CustomControls.CtlText
    Protected WithEvents txtRF2Code As CustomControls.CtlText
    Protected WithEvents txtRF3Code As CustomControls.CtlText
    Protected WithEvents txtRF4Code As CustomControls.CtlText


#End Region

    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        Dim blnRet As Boolean
        ' Because Page_Load does not load on postback, the stored record is loaded here first and
        ' then overwritten with the control values. If the load fails, nothing is saved.
        If strKey.Length > 0 Then
            blnRet = oMTPallet.LoadFromDB(strKey)
            If blnRet Then
                PrvCheck()
                SaveToObj()
                blnRet = oMTPallet.SaveToDB
                If blnRet Then
                    ' Marks the page state as active only after a successful save of an existing
                    ' record.
                    ViewState("VS_ObjStatus") = SysObjStatusConstants.SS_OBJSTATUS_ACTIVE
                Else
                    m_strErrorMsg = "objStatus=" & Convert.ToString(oMTPallet.ObjStatus) & "Save Data Error!" & oMTPallet.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oMTPallet.ErrorMessage & "Key=" & m_lKeyID
            End If
        Else
            ' New pallet: the empty object is filled only from the controls, so the saved code is
            ' whatever txtPalletNo holds.
            SaveToObj()
            blnRet = oMTPallet.SaveToDB
            If blnRet Then
                ' Passes the saved PalletNo on to PageAfterSaveInit.
                PageAfterSaveInit(oMTPallet.PalletNo, "", 0)
            Else
                m_strErrorMsg = "Save Data Error!" & oMTPallet.ErrorMessage
            End If

        End If

    End Sub
    ''' <summary>
    ''' Length, width and weight are shown in the nm number controls. Every other field goes to the
    ''' text, constant or lookup control with the matching name.
    ''' </summary>
    Private Sub ShowFrObj()
        txtPalletNo.Value = oMTPallet.PalletNo
        txtPalletNameC.Value = oMTPallet.PalletNameC
        txtPalletNameE.Value = oMTPallet.PalletNameE
        txtRemberCode.Value = oMTPallet.RemberCode
        ctValidFlag.Value = oMTPallet.ValidFlag
        ctDeleteFlag.Value = oMTPallet.DeleteFlag
        txtNote.Value = oMTPallet.Note
        txtStandarCode.Value = oMTPallet.StandarCode
        ctPltStatus.Value = oMTPallet.PltStatus
        ctPltType.Value = oMTPallet.PltType

        nmPltLength.Value = oMTPallet.PltLength
        nmPltWidth.Value = oMTPallet.PltWidth
        nmPltWeight.Value = oMTPallet.PltWeight

        txtRF1Code.Value = oMTPallet.RF1Code
        txtRF2Code.Value = oMTPallet.RF2Code
        txtRF3Code.Value = oMTPallet.RF3Code
        txtRF4Code.Value = oMTPallet.RF4Code
        mtContainerTypeNo.Value = oMTPallet.ContainerTypeNo
    End Sub
    ''' <summary>
    ''' Mirror of ShowFrObj; every field is overwritten, so for an existing record any field loaded
    ''' from the database is replaced by the control value.
    ''' </summary>
    Private Sub SaveToObj()
        oMTPallet.PalletNo = txtPalletNo.Value
        oMTPallet.PalletNameC = txtPalletNameC.Value
        oMTPallet.PalletNameE = txtPalletNameE.Value
        oMTPallet.RemberCode = txtRemberCode.Value
        oMTPallet.ValidFlag = ctValidFlag.Value
        oMTPallet.DeleteFlag = ctDeleteFlag.Value
        oMTPallet.Note = txtNote.Value
        oMTPallet.StandarCode = txtStandarCode.Value
        oMTPallet.PltStatus = ctPltStatus.Value
        oMTPallet.PltType = ctPltType.Value

        oMTPallet.PltLength = nmPltLength.Value

        oMTPallet.PltWidth = nmPltWidth.Value
        oMTPallet.PltWeight = nmPltWeight.Value
        oMTPallet.RF1Code = txtRF1Code.Value
        oMTPallet.RF2Code = txtRF2Code.Value
        oMTPallet.RF3Code = txtRF3Code.Value
        oMTPallet.RF4Code = txtRF4Code.Value
        oMTPallet.ContainerTypeNo = mtContainerTypeNo.Value
    End Sub
    ''' <summary>
    ''' Checks object-level permission on oMTPallet, then form-level permission, both with 0.
    ''' </summary>
    Private Sub PrvCheck()
        PageChkPrvObject(0, oMTPallet)
        PageChkPrvForm(0)
    End Sub
End Class
