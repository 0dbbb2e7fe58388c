Imports CalvoBex.SysConst
Imports CalvoBex.DBConst
Imports CalvoBex.MaintainConst
Imports CalvoBex.FolderTypeConst
Imports CalvoBex.LogTypeConst
Imports CalvoBex.CoordinationConst
Imports CalvoBex.PrivilegeConst
Imports CalvoBex.ErrorConst
Imports CalvoBex.MonitorConst
Imports CalvoBex.AttachmentConst

Partial Public Class MTLinerRec
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' The shipping-line record being edited; DoSave either loads it by key or fills a fresh one
    ''' before saving it.
    ''' </summary>
    Public oMT As New AWSvcMain.MTLiner
    Public lMaintainType As CalvoBex.SysConst.MaintainTypeConstants 'Maintain type

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        oMT.SetService(G_objService)
        Dim MainKey As String = G_objService.SB_MyTrim(Request("MainKey"))
        lMaintainType = CType(CInt(G_objService.SB_MyVal(Request("MTType"))), CalvoBex.SysConst.MaintainTypeConstants)
        If Not IsPostBack Then
            If MainKey.Length > 0 Then
                If oMT.LoadFromDB(MainKey) Then
                    ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" & oMT.ErrorMessage
                End If
            Else
                oMT.ValidFlag = 1
                ShowFrObj()
            End If
            PrvCheck()
        End If
    End Sub

    ''' <summary>
    ''' The Boolean returned by DoSave is discarded, so failures show up only through m_strErrorMsg.
    ''' </summary>
    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub

    Private Function DoSave() As Boolean
        Dim strLoadKey As String
        Dim blnLoadFromDB As Boolean

        ' A non-empty MainKey means an existing record: it is loaded first so that SaveToObj
        ' overlays the form values on the stored state, and if the load fails nothing is saved and
        ' the key is added to the error text.
        strLoadKey = G_objService.SB_MyTrim(Request("MainKey"))
        If strLoadKey.Length > 0 Then
            blnLoadFromDB = oMT.LoadFromDB(strLoadKey)
            If blnLoadFromDB Then
                SaveToObj()
                blnLoadFromDB = oMT.SaveToDB()
                ' A successful update leaves the page as it is; only the new-record path below
                ' calls PageAfterSaveInit.
                If blnLoadFromDB Then

                Else
                    m_strErrorMsg = "Save Data Error!" + oMT.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" + oMT.ErrorMessage + "Key=" + Convert.ToString(strLoadKey)
            End If
        Else
            ' With no key, the form values go into the fresh oMT, and after a successful save
            ' PageAfterSaveInit gets the new LinerNo plus an MTType query fragment built from
            ' lMaintainType.
            SaveToObj()

            blnLoadFromDB = oMT.SaveToDB()

            If blnLoadFromDB Then
                PageAfterSaveInit(oMT.LinerNo, "&MTType=" + CInt(lMaintainType).ToString, 1)

            Else
                m_strErrorMsg = "Save Data Error!" + oMT.ErrorMessage
            End If
        End If
    End Function

    Private Sub ShowFrObj()
        txtLinerNo.Value = oMT.LinerNo
        txtLinerNameC.Value = oMT.LinerNameC
        txtLinerNameE.Value = oMT.LinerNameE
        txtRemberCode.Value = oMT.RemberCode
        ctValidFlag.Value = oMT.ValidFlag
        txtNote.Value = oMT.Note
        txtStandarCode.Value = oMT.StandarCode
        ctLinerType.Value = oMT.LinerType
    End Sub
    ''' <summary>
    ''' Mirrors ShowFrObj field for field, so a new column has to be added to both methods.
    ''' </summary>
    Private Sub SaveToObj()
        oMT.LinerNo = txtLinerNo.Value
        oMT.LinerNameC = txtLinerNameC.Value
        oMT.LinerNameE = txtLinerNameE.Value
        oMT.RemberCode = txtRemberCode.Value
        oMT.ValidFlag = ctValidFlag.Value
        oMT.Note = txtNote.Value
        oMT.StandarCode = txtStandarCode.Value
        oMT.LinerType = ctLinerType.Value

    End Sub
    Private Sub PrvCheck()
        PageChkPrvObject(1412, oMT)
        PageChkPrvForm(1412)

        '对于主键Lock 普通程序员只能在新建时输入
        If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(251)) <= 0 And oMT.ObjStatus <> SysObjStatusConstants.Co_SysObjStatus_None Then
            ' Reached when SB_MyVal of system value 251 is 0 or less and oMT's status is not None;
            ' the If uses And, so both sides are always evaluated. Example: a value of 0 with a
            ' loaded record locks txtLinerNo, while a value of 1 or a new object leaves it
            ' editable.
            PageLockCtrl(txtLinerNo)
        End If
    End Sub
    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents txtLinerNo As WelraVio.CustomControls.CtlText
    Protected WithEvents txtRemberCode As WelraVio.CustomControls.CtlText
    Protected WithEvents ctLinerType As WelraVio.CustomControls.CtlConst
    Protected WithEvents ctValidFlag As WelraVio.CustomControls.CtlConst
    Protected WithEvents txtLinerNameC As WelraVio.CustomControls.CtlText
    Protected WithEvents txtLinerNameE As WelraVio.CustomControls.CtlText
    Protected WithEvents txtStandarCode As WelraVio.CustomControls.CtlText
    Protected WithEvents txtNote As WelraVio.CustomControls.CtlText
    Protected WithEvents BtnSave As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnNew As System.Web.UI.HtmlControls.HtmlInputButton
End Class
