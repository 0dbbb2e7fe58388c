Imports CalvoBex.SysConst
Imports System.Web.UI
Imports Fennoza.AWWMSMain
Imports Fennoza.AWSysScript
Imports Fennoza.AWWeiXin


Public Class JXCInItemRec
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Each request builds a fresh item object; Page_Load binds it to the service before any
    ''' load or save uses it.
    ''' </summary>
    Public oMMSInItem As New MMSInItem
    ''' <summary>
    ''' Set to 1 at the end of every save attempt, whether or not SaveToDB succeeded; it stays 0
    ''' only when the save is stopped for a missing receipt ID.
    ''' </summary>
    Public lOK As Integer = 0

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        oMMSInItem.SetService(G_objService)
        ' The database is read only on the first request; on postbacks the controls keep the
        ' values the user posted. With no key, ShowFrObj shows the defaults of the new,
        ' unloaded object.
        If Page.IsPostBack = False Then
            If m_lKeyID > 0 Then
                If oMMSInItem.LoadFromDB(m_lKeyID) = True Then
                    ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" + oMMSInItem.ErrorMessage
                    Response.Write(oMMSInItem.ErrorMessage)
                End If
            Else
                ShowFrObj()
            End If
        Else
        End If
        ' Captions and client hooks are not kept across requests by this code, so they are set
        ' again on every load, postback included.
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes.Item("title") = G_objService.DB_GetFieldCaption(7004009)
        ' Any keyup in quantity or price runs the client-side OnCheckAmount script.
        nmInItemQty.AttEvents = "onkeyup|OnCheckAmount()"
        nmInItemPri.AttEvents = "onkeyup|OnCheckAmount()"
        mtInItemCargoNo.SelPara = "MTMaterialNo"
        mtInItemPkgPackge.SelPara = "MTPackage"
        m_lInputChkIdx = 47001
        ' Runs after all other setup, so a confirmed receipt locks the form on every request.
        Call PrvCheck()

    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        If m_lKeyID > 0 Then
            ' The stored record is reloaded first and the form values are laid over it, so
            ' fields the form doesn't show keep their saved values.
            If oMMSInItem.LoadFromDB(m_lKeyID) = True Then
                SaveToObj()
                If oMMSInItem.SaveToDB = True Then
                    ViewState("VS_ObjStatus") = SysObjStatusConstants.objStatusLoaded
                Else
                    m_strErrorMsg = "objStatus=" & Convert.ToString(oMMSInItem.ObjStatus) & "Save Data Error!" + oMMSInItem.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" + oMMSInItem.ErrorMessage + "Key=" & m_lKeyID
            End If
        Else
            ' The receipt ID must be greater than 0; with 0 nothing is saved and lOK
            ' stays 0.
            If m_lFatherID > 0 Then
                oMMSInItem.InMainID = m_lFatherID
            Else
                m_strErrorMsg = "InMainID不能为空!"
                Exit Sub
            End If
            SaveToObj()
            If oMMSInItem.SaveToDB = True Then
            Else
                m_strErrorMsg = "Save Data Error!" + oMMSInItem.ErrorMessage
            End If
        End If
        lOK = 1

    End Sub

    Private Sub ShowFrObj()
        ' The fields here must match SaveToObj one for one, or a value shown here would be
        ' lost or left unchanged on save.
        nmInItemQty.Value = Convert.ToDouble(oMMSInItem.InItemQty)
        nmInItemPri.Value = Convert.ToDouble(oMMSInItem.InItemPri)
        nmInItemAmount.Value = Convert.ToDouble(oMMSInItem.InItemAmount)
        nmInItemOutQty.Value = Convert.ToDouble(oMMSInItem.InItemOutQty)
        mtInItemCargoNo.Value = oMMSInItem.InItemCargoNo
        txtInItemNote.Value = oMMSInItem.InItemNote


        nmInPackageQty.Value = Convert.ToDouble(oMMSInItem.InPackageQty)
        nmInQtyPerPackage.Value = Convert.ToDouble(oMMSInItem.InQtyPerPackage)
        txtInItemColor.Value = oMMSInItem.InItemColor
        nmInItemOutPkgQty.Value = Convert.ToDouble(oMMSInItem.InItemOutPkgQty)
        mtInItemPkgPackge.Value = oMMSInItem.InItemPkgPackge
        txtInItemPackge.Value = oMMSInItem.InItemPackge


    End Sub

    Private Sub SaveToObj()
        ' Converts the number controls back to Decimal, the reverse of ShowFrObj, for the same
        ' set of fields.
        oMMSInItem.InItemQty = CDec(nmInItemQty.Value)
        oMMSInItem.InItemPri = CDec(nmInItemPri.Value)
        oMMSInItem.InItemAmount = CDec(nmInItemAmount.Value)
        oMMSInItem.InItemOutQty = CDec(nmInItemOutQty.Value)
        oMMSInItem.InItemCargoNo = mtInItemCargoNo.Value
        oMMSInItem.InItemNote = txtInItemNote.Value


        oMMSInItem.InPackageQty = CDec(nmInPackageQty.Value)
        oMMSInItem.InQtyPerPackage = CDec(nmInQtyPerPackage.Value)
        oMMSInItem.InItemColor = txtInItemColor.Value
        oMMSInItem.InItemOutPkgQty = CDec(nmInItemOutPkgQty.Value)
        oMMSInItem.InItemPkgPackge = mtInItemPkgPackge.Value
        oMMSInItem.InItemPackge = txtInItemPackge.Value
    End Sub

    '检查是否能编辑
    Private Sub PrvCheck()
        ' A new line (key 0) is never locked. Otherwise the MMSInMain record named by the
        ' InMainID of the item loaded with m_lKeyID locks the form only when its ConfirmFlag
        ' is exactly 1. If either load fails, the form stays editable.
        If m_lKeyID > 0 Then


            Dim oMMSInMain As New MMSInMain
            oMMSInMain.SetService(G_objService)
            Dim oCheckItem As New MMSInItem
            oCheckItem.SetService(G_objService)

            If oCheckItem.LoadFromDB(m_lKeyID) = True Then
                If oMMSInMain.LoadFromDB(oCheckItem.InMainID) = True Then
                    If oMMSInMain.ConfirmFlag = 1 Then
                        PageLockForm()
                    End If
                End If
            End If
        End If


    End Sub

End Class
