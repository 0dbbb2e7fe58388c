Option Strict Off
Option Explicit On

Imports Fennoza.AWWMSMain


''' <summary>
''' Binds one material type record, held in oMTMatType, to the page's controls. On the first
''' request, Page_Load either loads the record named by the MainKey request value or starts a blank
''' one with defaults, and then ShowFrObj fills the controls. On save, DoSave reloads the record by
''' the same key (or keeps the blank object when there is none), SaveToObj copies the controls back
''' into it, and SaveToDB writes it. SetService must run before any load or save. PrvCheck runs on
''' every request, after that request's record has been prepared.
''' </summary>
Public Class MTMatTypeRec
    Inherits WelraVio.SysPageBase

    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents txtMatTypeNo As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtRemberCode As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents ctValidFlag As Global.WelraVio.CustomControls.CtlConst
    Protected WithEvents txtMatTypeNameC As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtMatTypeNameE As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents mtFatherNo As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents ctLargeClassFlag As Global.WelraVio.CustomControls.CtlConst
    Protected WithEvents ctDeleteFlag As Global.WelraVio.CustomControls.CtlConst
    Protected WithEvents mtMakingPersonNo As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents dtMakingDate As Global.WelraVio.CustomControls.CtlDate
    Protected WithEvents txtNote As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents BtnSave As Global.System.Web.UI.HtmlControls.HtmlInputButton

    ''' <summary>
    ''' A new object is built on every request, so on postback it holds no stored data until DoSave
    ''' loads it.
    ''' </summary>
    Public oMTMatType As New Fennoza.AWWMSMain.MTMatType
    ''' <summary>
    ''' An empty key means a new record is being entered.
    ''' </summary>
    Public lMainKey As String

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        '根据传入的参数LoadFromDB,传入的参数是lMainKey
        '用户编辑以后通过SaveToDB写入数据库
        oMTMatType.SetService(G_objService)
        lMainKey = G_objService.SB_MyTrim(Request("MainKey"))

        ' Only the first request fills the controls. On postback they keep what the user typed,
        ' and refilling them here would overwrite those edits.
        If Not Page.IsPostBack Then
            If lMainKey.Length > 0 Then
                If oMTMatType.LoadFromDB(lMainKey) Then
                    ShowFrObj()
                Else
                    ' A failed load leaves the controls empty and writes the error text straight
                    ' into the response.
                    m_strErrorMsg = "Load Data Error!" & oMTMatType.ErrorMessage
                    Response.Write(oMTMatType.ErrorMessage)
                End If
            Else
                '空的初始化。
                oMTMatType.ValidFlag = 1
                oMTMatType.MakingDate = Today
                oMTMatType.MakingPersonNo = G_objService.LG_GetParaStr(101)
                ShowFrObj()
            End If
        Else

        End If
        ' Set before PrvCheck so the checks below run with this value.
        m_lInputChkIdx = 50020
        PrvCheck()
    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub

    Private Function DoSave() As Boolean

        ' This local shadows the field and rereads the request, so the save uses the key posted
        ' with this click.
        Dim lMainKey As String

        lMainKey = G_objService.SB_MyTrim(Request("MainKey"))
        If lMainKey.Length > 0 Then
            ' Loading first means any properties SaveToObj does not set keep their stored values.
            ' If the load fails, nothing is saved and the message includes the key.
            If oMTMatType.LoadFromDB(lMainKey) Then
                SaveToObj()
                If oMTMatType.SaveToDB() Then
                    ' The base page gets the saved MatTypeNo after a successful write.
                    PageAfterSaveInit(oMTMatType.MatTypeNo, "", 0)
                Else
                    m_strErrorMsg = "Save Data Error!" & oMTMatType.ErrorMessage

                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oMTMatType.ErrorMessage & "Key=" & Convert.ToString(lMainKey)
            End If
        Else
            ' With no key, the record is built from the controls alone on top of the default
            ' object.
            SaveToObj()
            If oMTMatType.SaveToDB() Then
                PageAfterSaveInit(oMTMatType.MatTypeNo, "", 0)
            Else
                m_strErrorMsg = "Save Data Error!" & oMTMatType.ErrorMessage

            End If
        End If

    End Function

    ''' <summary>
    ''' Mirrors SaveToObj field for field, so a field added to one method must also be added to the
    ''' other.
    ''' </summary>
    Private Sub ShowFrObj()

        txtMatTypeNo.Value = oMTMatType.MatTypeNo
        txtMatTypeNameC.Value = oMTMatType.MatTypeNameC
        txtMatTypeNameE.Value = oMTMatType.MatTypeNameE
        txtRemberCode.Value = oMTMatType.RemberCode
        ctLargeClassFlag.Value = oMTMatType.LargeClassFlag
        ctValidFlag.Value = oMTMatType.ValidFlag
        ctDeleteFlag.Value = oMTMatType.DeleteFlag
        txtNote.Value = oMTMatType.Note

        mtFatherNo.Value = oMTMatType.FatherNo
        mtMakingPersonNo.Value = oMTMatType.MakingPersonNo
        dtMakingDate.Value = oMTMatType.MakingDate

    End Sub

    Private Sub SaveToObj()
        oMTMatType.MatTypeNo = txtMatTypeNo.Value
        oMTMatType.MatTypeNameC = txtMatTypeNameC.Value
        oMTMatType.MatTypeNameE = txtMatTypeNameE.Value
        oMTMatType.RemberCode = txtRemberCode.Value
        oMTMatType.LargeClassFlag = ctLargeClassFlag.Value
        oMTMatType.ValidFlag = ctValidFlag.Value
        oMTMatType.DeleteFlag = ctDeleteFlag.Value
        oMTMatType.Note = txtNote.Value

        oMTMatType.FatherNo = mtFatherNo.Value
        oMTMatType.MakingPersonNo = mtMakingPersonNo.Value
        oMTMatType.MakingDate = dtMakingDate.Value

    End Sub

    ''' <summary>
    ''' Checks privileges on the record object and then on the form, both with argument 0.
    ''' </summary>
    Private Sub PrvCheck()
        PageChkPrvObject(0, oMTMatType)
        PageChkPrvForm(0)
    End Sub


End Class
