Imports System.Web.UI

Imports Fennoza.SysInterface
Imports Fennoza.AWWMSMain
Imports WelraVio.CustomControls
Imports WelraVio

Public Class WMSInItemSepRec
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' One item object per request; Page_Load must give it the service before any LoadFromDB call.
    ''' </summary>
    Dim oWMSInItem As New WMSInItem
    Public strCheckForm  As String         '检查表单完整性

    ''' <summary>
    ''' Read again on every request, postbacks included, so DoSave splits the same record the page
    ''' first showed.
    ''' </summary>
    Dim lKey As Integer
    ''' <summary>
    ''' Set to 1 by DoSave on every path, whether or not the split succeeded.
    ''' </summary>
    Public lOK As Integer


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        oWMSInItem.SetService(G_objService)
        ' Request("MainKey") searches the query string, form, cookies and server variables; a key
        ' that is missing or not numeric ends up here as whatever SB_MyVal returns for it.
        lKey = G_objService.SB_MyVal(Request("MainKey"))

        ' Controls are filled only on the first request, so a postback keeps the quantity and date
        ' the user typed instead of the stored values.
        If Not IsPostBack Then

            If lKey > 0 Then
                If oWMSInItem.LoadFromDB(lKey) Then
                    ShowFrObj()                 '显示对象

                Else
                    m_strErrorMsg = "Load Data Error!" + oWMSInItem.ErrorMessage
                End If
            Else
                ' With no positive key, the controls show the unloaded object's property values.
                ShowFrObj()

            End If
        Else
            '不显示错误内容
        End If

        ' These handlers are set on every request, postbacks included.
        nmInPackageQty.AttEvents = "onkeyup|OnCheckAmount()"
        nmInItemWeight.AttEvents = "onkeyup|OnCheckAmount()"
        nmInItemPri.AttEvents = "onkeyup|OnCheckAmount()"
        nmInItemQty.AttEvents = "onkeyup|OnCheckFee()"

        mtInItemCargoNo.SelPara = "MTMaterialNo"
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)

        strCheckForm = G_objService.CK_GetFormInputChk(35204)

    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub

    Private Function DoSave() As Boolean


        ' The record is reloaded from the database on save instead of using state from the first
        ' request, because the object is rebuilt on every request.
        If oWMSInItem.LoadFromDB(lKey) Then


            ' Only the typed quantity and the trimmed production date come from the page; a result
            ' above zero counts as success.
            If oWMSInItem.MakeInItemSeperate(1, lKey, nmInItemQty.Value, "", "", "", -1, G_objService.SB_MyTrim(dtProductionDate.Value), "", "", 0) > 0 Then
                m_strErrorMsg = "拆分成功！"

            Else
                m_strErrorMsg = oWMSInItem.ErrorMessage
            End If
        Else
            m_strErrorMsg = oWMSInItem.ErrorMessage
        End If
        
        ' The window closes on success and failure alike, so m_strErrorMsg carries the only report
        ' of the outcome.
        Response.Write("<script>window.close();</script>")
        lOK = 1

    End Function

    ''' <summary>
    ''' Mirrors ShowFrObj field for field, so a field added to one should be added to the other.
    ''' </summary>
    Private Sub SaveToObj()

        oWMSInItem.InPackageQty = nmInPackageQty.Value
        oWMSInItem.InItemQty = nmInItemQty.Value
        oWMSInItem.InQtyPerPackage = nmInQtyPrePackage.Value
        oWMSInItem.InItemStatus = ctInItemStatus.Value
        oWMSInItem.InItemCargoNo = mtInItemCargoNo.Value
        oWMSInItem.InItemLength = nmInItemLength.Value
        oWMSInItem.InItemWidth = nmInItemWidth.Value
        oWMSInItem.InItemHeight = nmInItemHeight.Value
        oWMSInItem.InItemWeight = nmInItemWeight.Value
        oWMSInItem.InItemAmount = nmInItemAmount.Value
        oWMSInItem.InItemPri = nmInItemPri.Value
        oWMSInItem.InItemHSCode = mtInItemHSCode.Value
        oWMSInItem.InItemNote = txtInItemNote.Value
        oWMSInItem.InItemStyleNo = txtInItemStyleNo.Value
        oWMSInItem.ProductionDate = dtProductionDate.Value
        oWMSInItem.InItemColor = txtInItemColor.Value

    End Sub

    ''' <summary>
    ''' Copies the loaded record into the controls, one property to one control.
    ''' </summary>
    Private Sub ShowFrObj()


        nmInPackageQty.Value = oWMSInItem.InPackageQty
        nmInItemQty.Value = oWMSInItem.InItemQty
        nmInQtyPrePackage.Value = oWMSInItem.InQtyPerPackage
        ctInItemStatus.Value = oWMSInItem.InItemStatus
        mtInItemCargoNo.Value = oWMSInItem.InItemCargoNo
        nmInItemLength.Value = oWMSInItem.InItemLength
        nmInItemWidth.Value = oWMSInItem.InItemWidth
        nmInItemHeight.Value = oWMSInItem.InItemHeight
        nmInItemWeight.Value = oWMSInItem.InItemWeight
        nmInItemAmount.Value = oWMSInItem.InItemAmount
        nmInItemPri.Value = oWMSInItem.InItemPri
        mtInItemHSCode.Value = oWMSInItem.InItemHSCode
        txtInItemNote.Value = oWMSInItem.InItemNote
        txtInItemStyleNo.Value = oWMSInItem.InItemStyleNo
        dtProductionDate.Value = oWMSInItem.ProductionDate
        txtInItemColor.Value = oWMSInItem.InItemColor

    End Sub

End Class
