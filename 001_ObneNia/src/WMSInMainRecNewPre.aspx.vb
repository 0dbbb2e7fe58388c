Imports System.Xml
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports CalvoBex
Imports Fennoza.AWWMSMain
Imports AlleVel

Partial Public Class WMSInMainRecNewPre
    Inherits WelraVio.SysPageBase
    Public oInPreMain As New WMSInPreMain
    ''' <summary>
    ''' Holds the receipt header for one save: SaveToObj fills it from the form, DoSave writes it
    ''' with SaveToDB(-1), and after that write its InMainID links each new goods line, drives the
    ''' totals procedure and picks the page opened next.
    ''' </summary>
    Dim oInMain As New WMSInMain
    ''' <summary>
    ''' DoSave and SaveEditGrid each declare a local that reads OrderBillID from the request, so
    ''' neither of them reads this field.
    ''' </summary>
    Public lOrderBillID As Integer

    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    ''' <summary>
    ''' Binds the receipt objects to the service and takes the order (OrderBillID) from the request;
    ''' the first request keeps it in ViewState("OBLID"), where SaveToObj reads the receipt's order.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oInPreMain.SetService(G_objService)
        oInMain.SetService(G_objService)
        lOrderBillID = G_objService.SB_MyVal(Request("OrderBillID"))
        If Not IsPostBack Then
            ViewState("OBLID") = lOrderBillID
        End If
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
        Call PrvCheck()
    End Sub

    ''' <summary>
    ''' DoSave's Boolean result is discarded here. Whether the save worked shows to the user only
    ''' through the script alert or the follow-up page that DoSave sets up.
    ''' </summary>
    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        Call DoSave()
    End Sub

    ''' <summary>
    ''' The request's OrderBillID gates everything. A value of zero or below, or one SB_MyVal turns
    ''' into zero or below, skips the whole block and saves nothing. Order of steps: copy the header
    ''' from the form, refuse orders with no pre-announced goods, write the header, build and write
    ''' the lines, recalculate totals, then open the new receipt.
    ''' </summary>
    Private Function DoSave() As Boolean
        Dim lOrderBillID As Integer = G_objService.SB_MyVal(Request("OrderBillID"))
        If lOrderBillID > 0 Then

            ' SaveToObj copies ctWMSInnerType into WMSInnerType, and the next line overwrites it
            ' with 10. The assignment must stay after this call, or the form's value would be
            ' stored instead.
            Call SaveToObj()
            oInMain.WMSInnerType = 10
            oInPreMain.SetService(G_objService)

            ' The check counts WMSInPreItem rows for the order, not grid rows. An order with
            ' pre-announced goods still passes if every grid row is later skipped for quantity.
            ' The id is an Integer, so only digits reach the SQL text.
            Dim oRec As ADODB.Recordset
            Dim strSQL As String = "SELECT InPreItemID,InPreItemCargoNo FROM WMSInPreItem WHERE OrderBillID=" & lOrderBillID
            oRec = G_objService.DB_ExecSelectSQL(strSQL, False)
            ' This return happens before SaveToDB, so a refused order leaves no header behind. The
            ' alert is written straight into the response.
            If oRec.EOF Then
                Response.Write("<script>alert('该订单没有货物无法实际入库！');</script>")
                Return False
            End If

            ' If the header write reports failure, no lines are written, no totals are computed
            ' and no message is shown here.
            If oInMain.SaveToDB(-1) Then
                '添加明晶
                Dim oItemArr As New ArrayList
                ' The ArrayList is a reference type, so the items SaveEditGrid adds are visible in
                ' oItemArr when it returns.
                Call SaveEditGrid(oItemArr)


                Dim i As Integer
                For i = 0 To oItemArr.Count - 1
                    Dim oDelItem As WMSInItem = oItemArr(i)

                    ' Only objects flagged as new are tied to the freshly saved header and to the
                    ' request's order. An object loaded from the database keeps the InMainID and
                    ' OrderBillID it was stored with.
                    If oDelItem.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjStatusNew Then
                        '新添加的明晶
                        oDelItem.InMainID = oInMain.InMainID
                        oDelItem.OrderBillID = lOrderBillID

                    End If

                    ' Rows whose quantity is not above zero are built but never written. For
                    ' example, a grid row with UnInQty 0 produces an item that is dropped here,
                    ' and the totals procedure run next never sees it.
                    If oDelItem.InItemQty > 0 Then

                        oDelItem.SaveToDB()
                    End If

                Next

                '计算汇总
                G_objService.DB_ExecSelectSQL("exec AW_WMSInMain 1," & oInMain.InMainID, False)

                ' The totals procedure has already run by this point, so the page opened next
                ' shows recomputed sums. With InMainID 57 the follow-up URL is
                ' WMSInMainRec.aspx?MainKey=57.
                m_lKeyID = oInMain.InMainID
                m_strErrorMsg = "订单转入库成功！"
                Call PageAfterSaveInit("", "WMSInMainRec.aspx?MainKey=" & oInMain.InMainID.ToString(), 2)
            End If
        End If


    End Function


    ''' <summary>
    ''' Each form control's Value is copied into the property of the same meaning on oInMain.
    ''' Nothing is validated here; conversion and range rules, if any, live in the controls and in
    ''' WMSInMain.
    ''' </summary>
    Private Sub SaveToObj()
        ' The header's order id comes from the view-state key OBLID. DoSave and SaveEditGrid
        ' instead read OrderBillID from the request, so the header and the lines take their order
        ' id from different places.
        oInMain.OrderBillID = ViewState("OBLID")

        oInMain.InMainStatus = ctInMainStatus.Value
        oInMain.CommitFlag = ctCommitFlag.Value
        oInMain.CommitDate = dtCommitDate.Value
        oInMain.CommitPersonNo = mtCommitPersonNo.Value
        oInMain.ConfirmFlag = ctConfirmFlag.Value
        oInMain.ConfirmDate = dtConfirmDate.Value
        oInMain.ConfirmPersonNo = mtConfirmPersonNo.Value
        oInMain.OBLCode = txtOBLCode.Value

        oInMain.InContractCode = txtInContractCode.Value

        oInMain.StatusDate = dtStatusDate.Value
        oInMain.StatusPersonNo = mtStatusPersonNo.Value

        oInMain.InMainFeeWT = nmInMainFeeWT.Value
        oInMain.InFeeGrpNo = mtInFeeGrpNo.Value
        oInMain.FeeStartDate = dtFeeStartDate.Value
        oInMain.InCostGrpNo = mtInCostGrpNo.Value


        ' This value never reaches the database as read here, because DoSave replaces it with 10
        ' right after this method returns.
        oInMain.WMSInnerType = ctWMSInnerType.Value
        oInMain.InFeePayType = ctInFeePayType.Value

        oInMain.InMainCode = txtInMainCode.Value
        oInMain.InMainType = ctInMainType.Value

        oInMain.InMainDate = dtInMainDate.Value
        oInMain.InMainTime = txtInMainTime.Value
        oInMain.InMainQty = nmInMainQty.Value
        oInMain.InMainNote = txtInMainNote.Value
        oInMain.MakingDate = dtMakingDate.Value
        oInMain.MakingPersonNo = mtMakingPersonNo.Value
        oInMain.InPersonNo = mtInPersonNo.Value
        oInMain.DepartmentNo = mtDepartmentNo.Value
        oInMain.InMainFlowNo = txtInMainFlowNo.Value


        oInMain.WareHouseNo = mtWareHouseNo.Value
        oInMain.VenderNo = mtVenderNo.Value
        oInMain.InCustomerNo = mtInCustomerNo.Value

        oInMain.InMainPkgQty = nmInMainPkgQty.Value
        oInMain.VenderContactor = mtVenderContactor.Value
        oInMain.VenderTel = txtVenderTel.Value
        oInMain.VenderFax = txtVenderFax.Value
        oInMain.VenderEmail = txtVenderEmail.Value
        oInMain.CustomerContactor = mtCustomerContactor.Value
        oInMain.CustomerTel = txtCustomerTel.Value
        oInMain.CustomerFax = txtCustomerFax.Value
        oInMain.CustomerEmail = txtCustomerEmail.Value
        oInMain.InMainCarType = ctInMainCarType.Value
        oInMain.InMainCarNum = txtInMainCarNum.Value
        oInMain.InMainOutQty = nmInMainOutQty.Value
        oInMain.InMainDriverName = txtInMainDriverName.Value
        oInMain.InMainDriverTel = txtInMainDriverTel.Value
        oInMain.InMainPOCode = txtInMainPOCode.Value
        oInMain.BuyAgentNo = mtBuyAgentNo.Value

        oInMain.BuyAgentContactor = mtBuyAgentContactor.Value

        oInMain.BuyAgentTel = txtBuyAgentTel.Value
        oInMain.BuyAgentFax = txtBuyAgentFax.Value
        oInMain.BuyAgentEmail = txtBuyAgentEmail.Value
        oInMain.VenderName = txtVenderName.Value
        oInMain.VenderContactorName = txtVenderContactorName.Value
        oInMain.BuyAgentName = txtBuyAgentName.Value
        oInMain.BuyAgentContactorName = txtBuyAgentContactorName.Value
        oInMain.TruckCompanyName = txtTruckCompanyName.Value

        oInMain.CustomerCode = txtCustomerCode.Value
        oInMain.TransportCode = txtTransportCode.Value
        oInMain.InMainOrder = txtInMainOrder.Value
        oInMain.InBarCode = txtInBarCode.Value
        oInMain.InvoiceCode = txtInvoiceCode.Value

    End Sub
    ''' <summary>
    ''' Turns the grid's posted XML into WMSInItem objects, one per "row" element of the root. Each
    ''' cell is a child element named c_ plus its column index, and column 0 holds the existing item
    ''' id. Every row is appended, including rows with zero quantity; DoSave does the filtering.
    ''' </summary>
    Private Sub SaveEditGrid(ByVal oArr As ArrayList)
        Dim lFieldIdx As Integer = -1
        ' This is declared once, outside the row loop. A row whose material number finds no
        ' MTMaterial record therefore keeps the previous row's CustomType, and the first row
        ' starts at 0.
        Dim oBuyerType As Integer
        Dim lBillID As Integer = G_objService.SB_MyVal(Request("OrderBillID"))
        ' The raw grid XML is logged before parsing, so the exact posted data can be inspected.
        G_objService.Sys_WriteDebug("EditGrid_Data", CtlGridEdit1.FormXML)
        '添加/更新明细

        Dim strFormData As String
        strFormData = CtlGridEdit1.FormXML
        Dim doc As New XmlDocument
        Dim oItem As WMSInItem


        ' LoadXml throws on empty or malformed text, and nothing here catches it. Because DoSave
        ' calls this after the header is already saved, a bad grid post leaves a header with no
        ' lines and no totals.
        doc.LoadXml(strFormData)

        Dim docElem As XmlElement

        docElem = doc.DocumentElement

        Dim oXMLNodeList As XmlNodeList
        oXMLNodeList = docElem.SelectNodes("row")

        Dim node As XmlNode

        Dim oRec As ADODB.Recordset
        Dim i As Integer
        For i = 0 To oXMLNodeList.Count - 1
            node = oXMLNodeList.Item(i)
            oItem = New WMSInItem
            oItem.SetService(G_objService)
            ' A row with no c_0 element yields an empty string, so the row is treated as a new
            ' item.
            Dim lItemID As Integer = G_objService.SB_MyVal(SubGetXMLValueByIdx(node, 0))
            If lItemID > 0 Then
                oItem.LoadFromDB(lItemID)
                ' An id that belongs to a different order is not reused. The loaded object is
                ' thrown away and replaced with a fresh one, so stored lines of other orders are
                ' never overwritten from this page.
                If oItem.OrderBillID <> lBillID Then
                    oItem = New WMSInItem
                    oItem.SetService(G_objService)
                End If
            End If

            ' The grid's column names use the InPre prefix and map onto the InItem properties.
            ' Each block below looks up the column index and skips the field when the column is
            ' absent, leaving the property at its default or loaded value.
            lFieldIdx = CtlGridEdit1.CvtColNameToIdx("InPreItemCargoNo")

            If lFieldIdx >= 0 Then
                oItem.InItemCargoNo = G_objService.SB_GetNo(SubGetXMLValueByIdx(node, lFieldIdx))
                ' Single quotes in the material number are doubled before it is placed in the SQL.
                ' When a material is found, the line's cargo name is overwritten from
                ' MaterialNameC, and its CustomType decides the quantity handling below.
                oRec = G_objService.DB_ExecSelectSQL("SELECT * FROM MTMaterial where MaterialNo='" & Replace(G_objService.SB_GetNo(SubGetXMLValueByIdx(node, lFieldIdx)), "'", "''") & "' ", False)
                If Not oRec.EOF Then
                    oItem.InItemCargoName = G_objService.SB_MyTrim(oRec.Fields("MaterialNameC").Value)
                    oBuyerType = G_objService.SB_MyVal(oRec.Fields("CustomType").Value)
                End If
            End If
            lFieldIdx = CtlGridEdit1.CvtColNameToIdx("UnInQty")

            ' The quantity to receive comes from the grid's UnInQty column and also becomes
            ' InFromItemQty. For example, UnInQty 12 with CustomType 1 sets all three quantities
            ' to 12, while with CustomType 0 it leaves InItemQtyCus1 untouched.
            If CtlGridEdit1.CvtColNameToIdx("UnInQty") >= 0 Then
                oItem.InItemQty = G_objService.SB_MyVal(SubGetXMLValueByIdx(node, lFieldIdx))
                oItem.InFromItemQty = oItem.InItemQty
                If oBuyerType = 0 Then
                Else
                    oItem.InItemQtyCus1 = G_objService.SB_MyVal(SubGetXMLValueByIdx(node, lFieldIdx))
                End If
            End If

            lFieldIdx = CtlGridEdit1.CvtColNameToIdx("InPreItemPri")
            If CtlGridEdit1.CvtColNameToIdx("InPreItemPri") >= 0 Then
                oItem.InItemPri = G_objService.SB_MyVal(SubGetXMLValueByIdx(node, lFieldIdx))
            End If
            lFieldIdx = CtlGridEdit1.CvtColNameToIdx("InPreItemAmount")
            If CtlGridEdit1.CvtColNameToIdx("InPreItemAmount") >= 0 Then
                oItem.InItemAmount = G_objService.SB_MyVal(SubGetXMLValueByIdx(node, lFieldIdx))
            End If

            lFieldIdx = CtlGridEdit1.CvtColNameToIdx("InPreItemLength")
            If CtlGridEdit1.CvtColNameToIdx("InPreItemLength") >= 0 Then
                oItem.InItemLength = G_objService.SB_MyVal(SubGetXMLValueByIdx(node, lFieldIdx))
            End If
            lFieldIdx = CtlGridEdit1.CvtColNameToIdx("InPreItemWidth")
            If CtlGridEdit1.CvtColNameToIdx("InPreItemWidth") >= 0 Then
                oItem.InItemWidth = G_objService.SB_MyVal(SubGetXMLValueByIdx(node, lFieldIdx))
            End If
            lFieldIdx = CtlGridEdit1.CvtColNameToIdx("InPreItemHeight")
            If CtlGridEdit1.CvtColNameToIdx("InPreItemHeight") >= 0 Then
                oItem.InItemHeight = G_objService.SB_MyVal(SubGetXMLValueByIdx(node, lFieldIdx))
            End If
            lFieldIdx = CtlGridEdit1.CvtColNameToIdx("InPreItemVolumn")
            If CtlGridEdit1.CvtColNameToIdx("InPreItemVolumn") >= 0 Then
                oItem.InItemVolumn = G_objService.SB_MyVal(SubGetXMLValueByIdx(node, lFieldIdx))
            End If
            lFieldIdx = CtlGridEdit1.CvtColNameToIdx("InPreItemNote")
            If CtlGridEdit1.CvtColNameToIdx("InPreItemNote") >= 0 Then
                oItem.InItemNote = G_objService.SB_MyTrim(SubGetXMLValueByIdx(node, lFieldIdx))
            End If
            lFieldIdx = CtlGridEdit1.CvtColNameToIdx("InPreItemWeight")
            If CtlGridEdit1.CvtColNameToIdx("InPreItemWeight") >= 0 Then
                oItem.InItemWeight = G_objService.SB_MyVal(SubGetXMLValueByIdx(node, lFieldIdx))
            End If
            lFieldIdx = CtlGridEdit1.CvtColNameToIdx("InPreItemTolWt")
            If CtlGridEdit1.CvtColNameToIdx("InPreItemTolWt") >= 0 Then
                oItem.InItemTolWt = G_objService.SB_MyVal(SubGetXMLValueByIdx(node, lFieldIdx))
            End If
            lFieldIdx = CtlGridEdit1.CvtColNameToIdx("InPreItemTolVol")
            If CtlGridEdit1.CvtColNameToIdx("InPreItemTolVol") >= 0 Then
                oItem.InItemTolVol = G_objService.SB_MyVal(SubGetXMLValueByIdx(node, lFieldIdx))
            End If

            lFieldIdx = CtlGridEdit1.CvtColNameToIdx("InPrePackageQty")
            If CtlGridEdit1.CvtColNameToIdx("InPrePackageQty") >= 0 Then
                oItem.InPackageQty = G_objService.SB_MyVal(SubGetXMLValueByIdx(node, lFieldIdx))
            End If


            lFieldIdx = CtlGridEdit1.CvtColNameToIdx("InPreItemCodeNo")
            If CtlGridEdit1.CvtColNameToIdx("InPreItemCodeNo") >= 0 Then
                oItem.InItemCodeNo = G_objService.SB_MyTrim(SubGetXMLValueByIdx(node, lFieldIdx))
            End If


            lFieldIdx = CtlGridEdit1.CvtColNameToIdx("InPreItemStyleNo")
            If CtlGridEdit1.CvtColNameToIdx("InPreItemStyleNo") >= 0 Then
                oItem.InItemStyleNo = G_objService.SB_MyTrim(SubGetXMLValueByIdx(node, lFieldIdx))
            End If

            lFieldIdx = CtlGridEdit1.CvtColNameToIdx("ProductionDate")
            If CtlGridEdit1.CvtColNameToIdx("ProductionDate") >= 0 Then
                ' Dates go through DB_MyDate rather than SB_MyVal, so this is the only cell
                ' converted as a date.
                oItem.ProductionDate = G_objService.DB_MyDate(SubGetXMLValueByIdx(node, lFieldIdx))
            End If



            lFieldIdx = CtlGridEdit1.CvtColNameToIdx("InPrePCSPerPallet")
            If CtlGridEdit1.CvtColNameToIdx("InPrePCSPerPallet") >= 0 Then
                oItem.InItemPCSPerPallet = G_objService.SB_MyVal(SubGetXMLValueByIdx(node, lFieldIdx))
            End If


            lFieldIdx = CtlGridEdit1.CvtColNameToIdx("PackageName")
            If CtlGridEdit1.CvtColNameToIdx("PackageName") >= 0 Then
                oItem.PackageName = G_objService.SB_MyTrim(SubGetXMLValueByIdx(node, lFieldIdx))
            End If


            lFieldIdx = CtlGridEdit1.CvtColNameToIdx("InPreItemStatus")
            If CtlGridEdit1.CvtColNameToIdx("InPreItemStatus") >= 0 Then
                oItem.InItemStatus = G_objService.SB_MyVal(SubGetXMLValueByIdx(node, lFieldIdx))
            End If
            lFieldIdx = CtlGridEdit1.CvtColNameToIdx("PreItemLock")
            If CtlGridEdit1.CvtColNameToIdx("PreItemLock") >= 0 Then
                oItem.ItemLock = G_objService.SB_MyVal(SubGetXMLValueByIdx(node, lFieldIdx))
            End If


            lFieldIdx = CtlGridEdit1.CvtColNameToIdx("InPreItemMatch1No")
            If CtlGridEdit1.CvtColNameToIdx("InPreItemMatch1No") >= 0 Then
                oItem.InItemMatch1No = G_objService.SB_MyTrim(SubGetXMLValueByIdx(node, lFieldIdx))
            End If
            lFieldIdx = CtlGridEdit1.CvtColNameToIdx("InPreQtyPerPackage")
            If CtlGridEdit1.CvtColNameToIdx("InPreQtyPerPackage") >= 0 Then
                oItem.InQtyPerPackage = G_objService.SB_MyVal(SubGetXMLValueByIdx(node, lFieldIdx))
            End If

            lFieldIdx = CtlGridEdit1.CvtColNameToIdx("InPreItemHSCode")
            If CtlGridEdit1.CvtColNameToIdx("InPreItemHSCode") >= 0 Then
                oItem.InItemHSCode = G_objService.SB_MyTrim(SubGetXMLValueByIdx(node, lFieldIdx))
            End If


            lFieldIdx = CtlGridEdit1.CvtColNameToIdx("InPreItemColor")
            If CtlGridEdit1.CvtColNameToIdx("InPreItemColor") >= 0 Then
                oItem.InItemColor = G_objService.SB_MyTrim(SubGetXMLValueByIdx(node, lFieldIdx))
            End If


            ' The item is added whether or not its quantity is positive; DoSave decides which ones
            ' are written.
            oArr.Add(oItem)

        Next


    End Sub

    ''' <summary>
    ''' Builds the child name from the column index, so column 3 reads the element c_3. A missing
    ''' element returns an empty string instead of failing, and the callers' SB_MyVal or SB_MyTrim
    ''' then handle that empty value.
    ''' </summary>
    Public Function SubGetXMLValueByIdx(ByVal oNode As XmlNode, ByVal lCol As Integer) As String
        Dim oSubNode As XmlNode

        oSubNode = oNode.SelectSingleNode("c_" & lCol)
        If Not oSubNode Is Nothing Then
            Return oSubNode.InnerText
        End If
        Return ""
    End Function

    Private Sub PrvCheck()
    End Sub
End Class
