Partial Public Class TMSOrderItemRec
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' Server controls bound from the markup. Each field control pairs with one property of
    ''' oTrkCargoItem through ShowFrObj and SaveToObj, and BtnSave is the button whose ServerClick
    ''' this page handles.
    ''' </summary>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents mtTrkCargoNo As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents txtTrkCargoName As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtMaterialNumbers As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents nmCargoItemPkgQty As Global.WelraVio.CustomControls.CtlNumber
    Protected WithEvents txtCargoItemStyleNo As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents nmCargoItemWT As Global.WelraVio.CustomControls.CtlNumber
    Protected WithEvents ctCargoItemType As Global.WelraVio.CustomControls.CtlConst
    Protected WithEvents txtCargoItemCodeNo As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtCargoItemPackage As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents nmInPreQtyPrePackage As Global.WelraVio.CustomControls.CtlNumber
    Protected WithEvents nmCargoItemQty As Global.WelraVio.CustomControls.CtlNumber
    Protected WithEvents nmCargoItemPerVol As Global.WelraVio.CustomControls.CtlNumber
    Protected WithEvents txtUnNo As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents nmCargoItemPri As Global.WelraVio.CustomControls.CtlNumber
    Protected WithEvents nmCargoItemPerWT As Global.WelraVio.CustomControls.CtlNumber
    Protected WithEvents nmCargoItemVol As Global.WelraVio.CustomControls.CtlNumber
    Protected WithEvents nmCargoItemAmount As Global.WelraVio.CustomControls.CtlNumber
    Protected WithEvents nmCargoItemLen As Global.WelraVio.CustomControls.CtlNumber
    Protected WithEvents nmCargoItemWid As Global.WelraVio.CustomControls.CtlNumber
    Protected WithEvents nmCargoItemHei As Global.WelraVio.CustomControls.CtlNumber
    Protected WithEvents txtCargoItemRow As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents dtMakingDate As Global.WelraVio.CustomControls.CtlDate
    Protected WithEvents mtMakingPersonNo As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents ctDangerousLevel As Global.WelraVio.CustomControls.CtlConst
    Protected WithEvents nmPageNumber As Global.WelraVio.CustomControls.CtlNumber
    Protected WithEvents txtItemShipper As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtItemActShipperName As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtItemShipperTel As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtConsignee As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtActConsignee As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtConsigneeTel As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtCargoItemNote As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents dtRailWayStationDate As Global.WelraVio.CustomControls.CtlDate
    Protected WithEvents CtlTabExt1 As Global.WelraVio.CustomControls.CtlTabExt
    Protected WithEvents BtnSave1 As Global.WelraVio.CustomControls.CtlButton
    Protected WithEvents BtnNew1 As Global.WelraVio.CustomControls.CtlButton
    Protected WithEvents BtnBack As Global.WelraVio.CustomControls.CtlButton
    Protected WithEvents BtnSave As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnNew As Global.System.Web.UI.HtmlControls.HtmlInputButton

    ''' <summary>
    ''' The cargo line being edited, shared by every method here. ShowFrObj reads it into the
    ''' controls, SaveToObj writes the controls back into it, PrvCheck checks it and
    ''' MakeOrderaddress fills its shipper and consignee fields.
    ''' </summary>
    Public oTrkCargoItem As New Fennoza.AWTruckMain.TrkCargoItem()
    ''' <summary>
    ''' Order bill used only by MakeOrderaddress, as the source of default shipper and consignee
    ''' details for the line.
    ''' </summary>
    Public oOBL As New Fennoza.AWTruckMain.TrkOrderBill

    Public Sub New()
        ' Page_Load is attached to Load here in the constructor instead of through a Handles
        ' clause.
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    ''' <summary>
    ''' Binds the cargo line and its order to the service; the first request shows the stored line (MainKey)
    ''' or a new line of the order in OrderBillID, prefilled with the order's shipper and consignee.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oTrkCargoItem.SetService(G_objService)
        oOBL.SetService(G_objService)
        If Not IsPostBack Then
            If m_lKeyID > 0 Then
                If oTrkCargoItem.LoadFromDB(m_lKeyID) Then
                    Call ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" & oTrkCargoItem.ErrorMessage
                End If
            Else
                Call MakeOrderaddress(CInt(G_objService.SB_MyVal(Request("OrderBillID"))))
                Call ShowFrObj()
            End If
        End If
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
        Call PrvCheck()
    End Sub

    ''' <summary>
    ''' Saves the form in one of two ways, chosen by m_lKeyID. Above zero, it updates that existing
    ''' line and logs the change. Zero or less, it inserts a new line under the order bill named in
    ''' the request. Success sets VS_ObjStatus to the work state and writes a script that alerts and
    ''' closes the parent dialog. Failure puts the reason in m_strErrorMsg.
    ''' </summary>
    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick

        Dim bRet As Boolean

        If m_lKeyID > 0 Then
            ' The line is reloaded first, so properties that the form does not show keep their
            ' stored values. OrderBillID is one of them, and SaveToObj overwrites only the
            ' form-mapped properties.
            bRet = oTrkCargoItem.LoadFromDB(m_lKeyID)
            If bRet Then
                ' A second copy is loaded before SaveToDB, so it still holds the values from
                ' before the edit. AddLog1 compares it with the saved object to record what
                ' changed.
                Dim oOld As New Fennoza.AWTruckMain.TrkCargoItem
                oOld.SetService(G_objService)
                oOld.LoadFromDB(m_lKeyID)
                SaveToObj()
                bRet = oTrkCargoItem.SaveToDB()
                If bRet Then
                    ' Logging runs only after a successful save, so a failed update records no
                    ' change.
                    oTrkCargoItem.AddLog1(oOld, oTrkCargoItem)
                    Me.ViewState("VS_ObjStatus") = CalvoBex.SysConst.SysObjStatusConstants.enmSysObjWork
                    Me.Response.Write("<script >alert('保存成功');parent.G_DialogClose();</script>")
                Else
                    ' The numeric ObjStatus of the item is put in front of the message.
                    m_strErrorMsg = "objStatus=" & Convert.ToString(CInt(oTrkCargoItem.ObjStatus)) & "Save Data Error!" & oTrkCargoItem.ErrorMessage
                End If
            Else
                ' Reached when the key does not load. Nothing is saved, and the key is appended to
                ' the message.
                m_strErrorMsg = "Save Data But Load Error!" & oTrkCargoItem.ErrorMessage & "Key=" & m_lKeyID
            End If


        Else
            SaveToObj()
            ' A new line takes its parent order from the OrderBillID request value, since no
            ' control on the form maps to it. The value goes through SB_MyVal and CInt, so "1024"
            ' becomes 1024.
            oTrkCargoItem.OrderBillID = CInt(G_objService.SB_MyVal(Request("OrderBillID")))
            bRet = oTrkCargoItem.SaveToDB()
            If bRet Then
                Me.ViewState("VS_ObjStatus") = CalvoBex.SysConst.SysObjStatusConstants.enmSysObjWork
                ' The id that SaveToDB assigned to the new line is kept in ViewState as VS_IDKey.
                Me.ViewState("VS_IDKey") = oTrkCargoItem.TrkCargoItemID
                Me.Response.Write("<script >alert('保存成功');parent.G_DialogClose();</script>")

            Else
                m_strErrorMsg = "Save Data Error!" & oTrkCargoItem.ErrorMessage
                ' When an insert fails, the message is also written into the response and passed
                ' to Sys_WriteDebug.
                Me.Response.Write(oTrkCargoItem.ErrorMessage)
                G_objService.Sys_WriteDebug(oTrkCargoItem.ErrorMessage, oTrkCargoItem.ErrorMessage)
            End If

        End If


    End Sub

    ''' <summary>
    ''' Copies every stored property into its control, widening numbers with CDbl for the number
    ''' controls. The mapping must stay the mirror of SaveToObj, or a field would be shown but not
    ''' saved, or saved but not shown.
    ''' </summary>
    Private Sub ShowFrObj()

        ctCargoItemType.Value = oTrkCargoItem.CargoItemType
        mtTrkCargoNo.Value = oTrkCargoItem.TrkCargoNo
        txtTrkCargoName.Value = oTrkCargoItem.TrkCargoName
        txtCargoItemRow.Value = oTrkCargoItem.CargoItemRow
        nmCargoItemQty.Value = CDbl(oTrkCargoItem.CargoItemQty)
        nmCargoItemWT.Value = CDbl(oTrkCargoItem.CargoItemWT)
        nmCargoItemVol.Value = CDbl(oTrkCargoItem.CargoItemVol)
        nmCargoItemPerVol.Value = CDbl(oTrkCargoItem.CargoItemPerVol)
        nmCargoItemPkgQty.Value = CDbl(oTrkCargoItem.CargoItemPkgQty)
        txtCargoItemPackage.Value = oTrkCargoItem.CargoItemPackage
        nmCargoItemPerWT.Value = CDbl(oTrkCargoItem.CargoItemPerWT)
        nmCargoItemLen.Value = CDbl(oTrkCargoItem.CargoItemLen)
        nmCargoItemWid.Value = CDbl(oTrkCargoItem.CargoItemWid)
        nmCargoItemHei.Value = CDbl(oTrkCargoItem.CargoItemHei)
        txtCargoItemNote.Value = oTrkCargoItem.CargoItemNote
        txtCargoItemStyleNo.Value = oTrkCargoItem.CargoItemStyleNo
        txtCargoItemCodeNo.Value = oTrkCargoItem.CargoItemCodeNo
        nmCargoItemPri.Value = CDbl(oTrkCargoItem.CargoItemPri)
        nmCargoItemAmount.Value = CDbl(oTrkCargoItem.CargoItemAmount)
        dtMakingDate.Value = oTrkCargoItem.MakingDate
        mtMakingPersonNo.Value = oTrkCargoItem.MakingPersonNo
        ctDangerousLevel.Value = G_objService.SB_MyVal(oTrkCargoItem.DangerousLevel)

        nmPageNumber.Value = CDbl(oTrkCargoItem.PageNumber)
        txtUnNo.Value = oTrkCargoItem.UnNo
        ' nmInPreQtyPrePackage carries CargoItemPlanQty. SaveToObj writes it back to the same
        ' property.
        nmInPreQtyPrePackage.Value = CDbl(oTrkCargoItem.CargoItemPlanQty)
        txtMaterialNumbers.Value = oTrkCargoItem.MaterialNumbers

        txtItemShipper.Value = oTrkCargoItem.ItemShipper
        txtItemActShipperName.Value = oTrkCargoItem.ItemActShipperName
        txtItemShipperTel.Value = oTrkCargoItem.ItemShipperTel
        txtConsignee.Value = oTrkCargoItem.Consignee
        txtActConsignee.Value = oTrkCargoItem.ActConsignee
        txtConsigneeTel.Value = oTrkCargoItem.ConsigneeTel
        dtRailWayStationDate.Value = oTrkCargoItem.RailWayStationDate

    End Sub


    ''' <summary>
    ''' Writes the control values back, converting numbers with CDec. For example, a weight of 12.5
    ''' in nmCargoItemWT becomes 12.5D in CargoItemWT. OrderBillID and CargoItemGetQty are not
    ''' touched here, so they keep whatever the object already holds.
    ''' </summary>
    Private Sub SaveToObj()
        oTrkCargoItem.CargoItemType = ctCargoItemType.Value
        oTrkCargoItem.TrkCargoNo = mtTrkCargoNo.Value
        oTrkCargoItem.TrkCargoName = txtTrkCargoName.Value
        oTrkCargoItem.CargoItemRow = txtCargoItemRow.Value
        oTrkCargoItem.CargoItemQty = CDec(nmCargoItemQty.Value)
        oTrkCargoItem.CargoItemWT = CDec(nmCargoItemWT.Value)
        oTrkCargoItem.CargoItemVol = CDec(nmCargoItemVol.Value)
        oTrkCargoItem.CargoItemPerVol = CDec(nmCargoItemPerVol.Value)
        oTrkCargoItem.CargoItemPkgQty = CDec(nmCargoItemPkgQty.Value)
        oTrkCargoItem.CargoItemPackage = txtCargoItemPackage.Value
        oTrkCargoItem.CargoItemPerWT = CDec(nmCargoItemPerWT.Value)
        oTrkCargoItem.CargoItemLen = CDec(nmCargoItemLen.Value)
        oTrkCargoItem.CargoItemWid = CDec(nmCargoItemWid.Value)
        oTrkCargoItem.CargoItemHei = CDec(nmCargoItemHei.Value)
        oTrkCargoItem.CargoItemNote = txtCargoItemNote.Value
        oTrkCargoItem.CargoItemStyleNo = txtCargoItemStyleNo.Value
        oTrkCargoItem.CargoItemCodeNo = txtCargoItemCodeNo.Value
        oTrkCargoItem.CargoItemPri = CDec(nmCargoItemPri.Value)
        oTrkCargoItem.CargoItemAmount = CDec(nmCargoItemAmount.Value)
        oTrkCargoItem.MakingDate = dtMakingDate.Value
        oTrkCargoItem.MakingPersonNo = mtMakingPersonNo.Value
        oTrkCargoItem.DangerousLevel = ctDangerousLevel.Value
        oTrkCargoItem.PageNumber = CDec(nmPageNumber.Value)
        oTrkCargoItem.UnNo = txtUnNo.Value
        oTrkCargoItem.CargoItemPlanQty = CDec(nmInPreQtyPrePackage.Value)
        oTrkCargoItem.MaterialNumbers = txtMaterialNumbers.Value
        oTrkCargoItem.ItemShipper = txtItemShipper.Value
        oTrkCargoItem.ItemActShipperName = txtItemActShipperName.Value
        oTrkCargoItem.ItemShipperTel = txtItemShipperTel.Value
        oTrkCargoItem.Consignee = txtConsignee.Value
        oTrkCargoItem.ActConsignee = txtActConsignee.Value
        oTrkCargoItem.ConsigneeTel = txtConsigneeTel.Value
        oTrkCargoItem.RailWayStationDate = dtRailWayStationDate.Value
    End Sub
    ''' <summary>
    ''' Runs PageChkPrvObject on the item, then locks the whole form when CargoItemGetQty is above
    ''' zero. A quantity of 3 locks it, while 0 leaves it editable. The item must already be loaded
    ''' for that quantity to be meaningful.
    ''' </summary>
    Private Sub PrvCheck()
        PageChkPrvObject(0, oTrkCargoItem)
        If oTrkCargoItem.CargoItemGetQty > 0 Then
            PageLockForm()
        End If
    End Sub


    ''' <summary>
    ''' Prefills the line's shipper and consignee from the order bill's Obj_Shipper. It fills only
    ''' oTrkCargoItem; ShowFrObj, run afterwards, is what copies those values into the controls. If
    ''' the bill does not load, the item's fields are left as they were.
    ''' </summary>
    Private Sub MakeOrderaddress(ByVal lMyOrderBillID As Integer)

        ' For an id of zero or less, a script is written that alerts an order id error and closes
        ' the parent dialog.
        If lMyOrderBillID <= 0 Then Me.Response.Write("<script >alert('订单ID出现错误！');parent.G_DialogClose();</script>")
        Dim bRet As Boolean = oOBL.LoadFromDB(lMyOrderBillID)
        If bRet Then
            oTrkCargoItem.ItemShipper = oOBL.Obj_Shipper.Shipper
            ' The bill's ActShipperNo goes into ItemActShipperName, and below it ActConsigneeNo
            ' goes into ActConsignee.
            oTrkCargoItem.ItemActShipperName = oOBL.Obj_Shipper.ActShipperNo
            oTrkCargoItem.ItemShipperTel = oOBL.Obj_Shipper.Shippertel

            oTrkCargoItem.Consignee = oOBL.Obj_Shipper.Consignee
            oTrkCargoItem.ActConsignee = oOBL.Obj_Shipper.ActConsigneeNo
            oTrkCargoItem.ConsigneeTel = oOBL.Obj_Shipper.ConsigneeTel
        End If

    End Sub


End Class
