Imports System.Web.UI
Imports Fennoza.AWWMSMain

''' <summary>
''' Edit page for one line of an outbound pre-order: Page_Load fills the controls from an
''' MMSOutPreItem on the first request, BtnSave_ServerClick copies the posted values back and saves
''' them, and PrvCheck may lock the form afterwards.
''' </summary>
Public Class JXCOutPreItemRec
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' Used by both load and save, and rebound to G_objService on each request before any
    ''' LoadFromDB or SaveToDB call.
    ''' </summary>
    Public oMMSOutPreItem As New MMSOutPreItem()
    ''' <summary>
    ''' Starts at 0 on every request and becomes 1 at the end of any save attempt that passes the
    ''' parent-id check, whether SaveToDB succeeded or not.
    ''' </summary>
    Public lOK As Integer = 0


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim bolReturn As Boolean

        oMMSOutPreItem.SetService(G_objService)

        ' Controls are filled only on the first request; on postback they keep the posted values,
        ' which SaveToObj then reads.
        If Page.IsPostBack = False Then
            ' A key above 0 edits a stored line; otherwise the controls show the values of a fresh
            ' MMSOutPreItem.
            If m_lKeyID > 0 Then
                '编辑记录
                bolReturn = oMMSOutPreItem.LoadFromDB(m_lKeyID)
                If bolReturn = True Then
                    Call ShowFrObj()
                    ' Once any quantity has been prepared (ReadyItemQty above 0), the whole form
                    ' is locked against editing.
                    If oMMSOutPreItem.ReadyItemQty > 0 Then
                        Call PageLockForm() ''锁定整个页面
                    End If
                Else
                    ' The load error is kept in m_strErrorMsg and also written straight into the
                    ' response.
                    m_strErrorMsg = "Load Data Error!" & oMMSOutPreItem.ErrorMessage
                    Response.Write(oMMSOutPreItem.ErrorMessage)
                End If
            Else
                Call ShowFrObj()
            End If
        Else
        End If


        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008) ''"保存"
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009) ''"保存数据"

        ' Typing in quantity or price runs the client function OnCheckAmount; the server itself
        ' never computes the amount and saves whatever amount was posted.
        nmOutPreItemQty.AttEvents = "onkeyup|OnCheckAmount()"
        nmOutPreItemPri.AttEvents = "onkeyup|OnCheckAmount()"

        ''物料
        mtOutPreItemCargoNo.SelPara = "MTMaterialNo"
        mtOutPreItemPkgPackge.SelPara = "MTPackage"

        ' m_lInputChkIdx must be set before PrvCheck runs.
        m_lInputChkIdx = 47011
        Call PrvCheck()
    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles BtnSave.ServerClick
        '保存
        Dim bolReturn As Boolean

        oMMSOutPreItem.SetService(G_objService)

        ' Updates reload the stored record first, so any property SaveToObj does not set keeps its
        ' stored value when SaveToDB writes the object back.
        If m_lKeyID > 0 Then
            '更新
            bolReturn = oMMSOutPreItem.LoadFromDB(m_lKeyID)
            If bolReturn = True Then
                Call SaveToObj()
                bolReturn = oMMSOutPreItem.SaveToDB
                If bolReturn = True Then
                    Me.ViewState("VS_ObjStatus") = CalvoBex.SysConst.SysObjStatusConstants.G_CST_OBJ_STATUS_UPDATE
                Else
                    m_strErrorMsg = "objStatus=" & Convert.ToString(oMMSOutPreItem.ObjStatus) & "Save Data Error!" & oMMSOutPreItem.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oMMSOutPreItem.ErrorMessage & "Key=" & m_lKeyID
            End If
        Else
            ' A new line needs a parent id above 0, so a father id of 0 sets the error and
            ' returns before SaveToObj runs and before lOK is set.
            bolReturn = (m_lFatherID > 0)
            If bolReturn = True Then
                oMMSOutPreItem.OutPreMainID = m_lFatherID
            Else
                m_strErrorMsg = "OutPreMainID不能为空!"
                Exit Sub
            End If
            Call SaveToObj()
            bolReturn = oMMSOutPreItem.SaveToDB
            If bolReturn = True Then
            Else
                m_strErrorMsg = "Save Data Error!" & oMMSOutPreItem.ErrorMessage
            End If
        End If
        lOK = 1

    End Sub

    ''' <summary>
    ''' Mirrors SaveToObj field by field; a field added to one must be added to the other.
    ''' </summary>
    Private Sub ShowFrObj()
        mtOutPreItemCargoNo.Value = oMMSOutPreItem.OutPreItemCargoNo
        txtOutPreItemColor.Value = oMMSOutPreItem.OutPreItemColor
        nmOutPreItemPri.Value = oMMSOutPreItem.OutPreItemPri
        nmOutPreItemQty.Value = oMMSOutPreItem.OutPreItemQty
        nmOutPreItemAmount.Value = oMMSOutPreItem.OutPreItemAmount
        nmOutPrePackageQty.Value = oMMSOutPreItem.OutPrePackageQty
        nmOutPreQtyPerPackage.Value = oMMSOutPreItem.OutPreQtyPerPackage
        mtOutPreItemPkgPackge.Value = oMMSOutPreItem.OutPreItemPkgPackge
        txtOutPreItemNote.Value = oMMSOutPreItem.OutPreItemNote
    End Sub

    Private Sub SaveToObj()
        oMMSOutPreItem.OutPreItemPri = nmOutPreItemPri.Value
        oMMSOutPreItem.OutPreItemAmount = nmOutPreItemAmount.Value
        oMMSOutPreItem.OutPreItemPkgPackge = mtOutPreItemPkgPackge.Value
        oMMSOutPreItem.OutPreItemCargoNo = mtOutPreItemCargoNo.Value
        oMMSOutPreItem.OutPreQtyPerPackage = nmOutPreQtyPerPackage.Value
        oMMSOutPreItem.OutPrePackageQty = nmOutPrePackageQty.Value
        oMMSOutPreItem.OutPreItemNote = txtOutPreItemNote.Value
        oMMSOutPreItem.OutPreItemQty = nmOutPreItemQty.Value
        oMMSOutPreItem.OutPreItemColor = txtOutPreItemColor.Value

    End Sub

    Private Sub PrvCheck()
        ' Applies the page permission check against the item object before the confirmation lock
        ' is tested.
        Call PageChkPrvObject(0, oMMSOutPreItem)

        If m_lKeyID > 0 Then
            Dim oMain As New MMSOutPreMain()
            oMain.SetService(G_objService)
            ' On a postback the line is not loaded yet, so it is read here for its parent id.
            If Page.IsPostBack Then oMMSOutPreItem.LoadFromDB(m_lKeyID)
            Dim bolReturn = oMain.LoadFromDB(oMMSOutPreItem.OutPreMainID)
            If bolReturn = True Then
                ' When the parent MMSOutPreMain of the line has PreConfirmFlag 1, the form is
                ' locked even if no goods were prepared.
                If oMain.PreConfirmFlag = 1 Then Call PageLockForm()

            End If

        End If

    End Sub
End Class
