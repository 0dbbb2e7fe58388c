' Code-behind for a web page that creates a new outbound pre-plan record for an order given by the
' OrderBillID request value. On save, the header controls are copied into a WMSOutPreMain object,
' and the editable grid's posted XML is turned into a list of WMSOutPreItem objects. The header is
' written first, and only if that succeeds are the items linked to the new header ID and written.
' After that the browser is sent to the record page for the new ID. The header object and order ID
' are page fields shared between the load handler and the save handler.
Option Explicit On
Imports System
Imports System.Data.SqlClient
Imports WelraVio
Imports CalvoBex
Imports Fennoza.AWWMSMain

Partial Public Class WMSOutPreMainRecNew
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' One header object per request; SaveToObj fills it and the save handler writes it, then reads
    ''' its OutPreMainID to link the item rows.
    ''' </summary>
    Public oOutPreMain As New WMSOutPreMain
    ''' <summary>
    ''' Set in Page_Load on every request, including postbacks, because ASP.NET raises Load before
    ''' the button's click event. The save handler acts only when this is above zero.
    ''' </summary>
    Dim lOrderBillID As Integer

    Public Sub New()
        ' Load is wired here rather than by a Handles clause, so Page_Load runs on every request
        ' before any postback event handler.
        AddHandler Load, AddressOf Page_Load
    End Sub

    ''' <summary>
    ''' Binds oOutPreMain to the service and takes the order (OrderBillID) that the new plan is saved under.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oOutPreMain.SetService(G_objService)
        lOrderBillID = G_objService.SB_MyVal(Request("OrderBillID"))
        ' The button text and tooltip come from caption lookups on the service, not from literals
        ' in the markup.
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
        Call PrvCheck()
    End Sub

    ''' <summary>
    ''' Save flow: fill the header, build the item list, save the header, then save the items.
    ''' Parsing happens before any database write, so a grid parse error leaves nothing saved.
    ''' </summary>
    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick

        ' When m_lKeyID is above zero the handler returns without saving, so this page only
        ' inserts and never updates an existing header.
        If m_lKeyID > 0 Then
            Exit Sub
        End If

        If lOrderBillID > 0 Then
            oOutPreMain.OrderBillID = lOrderBillID
            ' Every header saved from this page gets the fixed inner type 10.
            oOutPreMain.WMSInnerType = 10

            SaveToObj()
            'Save Grid 数据 Begin 
            Dim oArr As New System.Collections.ArrayList
            ' Items are built before the header exists, so new items have no OutPreMainID yet; the
            ' loop below sets it after the header save.
            SaveEditGrid(oArr)
            ' If the header save fails, no item is written and the error text from the header
            ' object is shown instead.
            If oOutPreMain.SaveToDB() = True Then
                For I As Integer = 0 To oArr.Count - 1
                    Dim oItem As WMSOutPreItem = oArr(I)
                    ' Only items whose ObjStatus equals EditSaved receive the new header ID. Other
                    ' items keep whatever header ID they already held.
                    If oItem.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.EditSaved Then
                        oItem.OutPreMainID = oOutPreMain.OutPreMainID
                    End If
                    ' Rows with a quantity of zero or less are built but never written. For
                    ' example, a grid row with UnOutQty "0" is dropped from the plan.
                    If oItem.OutPreItemQty > 0 Then
                        oItem.SaveToDB()
                    End If
                Next

                ' After saving, the page moves to the record view for the new header, passing its
                ' ID as MainKey.
                PageAfterSaveInit("", "WMSOutPreMainRec.aspx?MainKey=" & oOutPreMain.OutPreMainID, 2)
            Else
                m_strErrorMsg = "Save Data Error!" & oOutPreMain.ErrorMessage
            End If


        End If


    End Sub

    ''' <summary>
    ''' Copies every header control into oOutPreMain with no checks of its own. Any validation is
    ''' left to WMSOutPreMain.SaveToDB.
    ''' </summary>
    Private Sub SaveToObj()
        oOutPreMain.OutPreMainFlowNo = txtOutPreMainFlowNo.Value
        oOutPreMain.OutPreMainCode = txtOutPreMainCode.Value
        oOutPreMain.OutPreMainDate = dtOutPreMainDate.Value
        oOutPreMain.OutPreMainTime = txtOutPreMainTime.Value
        oOutPreMain.OutPreMainStatus = ctOutPreMainStatus.Value
        oOutPreMain.OutPreMainNote = txtOutPreMainNote.Value
        oOutPreMain.OutPrePersonNo = mtOutPrePersonNo.Value
        oOutPreMain.DepartmentNo = mtDeparmentNo.Value
        oOutPreMain.PreBuyerNo = mtPreBuyerNo.Value
        oOutPreMain.PreOutCustomerNo = mtPreOutCustomerNo.Value
        oOutPreMain.WareHouseNo = mtOutWareHouseNo.Value
        oOutPreMain.OutPreMainType = ctOutPreMainType.Value
        oOutPreMain.MakingPersonNo = mtMakingPersonNo.Value
        oOutPreMain.MakingDate = dtMakingDate.Value
        oOutPreMain.OutPreContractCode = txtOutPreContractCode.Value
        oOutPreMain.PreSendAddr = txtPreSendAddr.Value
        oOutPreMain.OrderOutDate = dtOrderOutDate.Value
        oOutPreMain.VenderContactor = mtVenderContactor.Value
        oOutPreMain.VenderTel = txtVenderTel.Value
        oOutPreMain.VenderFax = txtVenderFax.Value
        oOutPreMain.VenderEmail = txtVenderEmail.Value
        oOutPreMain.CustomerContactor = mtCustomerContactor.Value
        oOutPreMain.CustomerTel = txtCustomerTel.Value
        oOutPreMain.CustomerFax = txtCustomerFax.Value
        oOutPreMain.CustomerEmail = txtCustomerEmail.Value
        oOutPreMain.BuyAgentNo = mtBuyAgentNo.Value
        oOutPreMain.BuyAgentContactor = mtBuyAgentContactor.Value
        oOutPreMain.BuyAgentTel = txtBuyAgentTel.Value
        oOutPreMain.BuyAgentFax = txtBuyAgentFax.Value
        oOutPreMain.BuyAgentEmail = txtBuyAgentEmail.Value
        oOutPreMain.PreBuyerName = txtPreBuyerName.Value
        oOutPreMain.VenderContactorName = txtVenderContactorName.Value
        oOutPreMain.BuyAgentName = txtBuyAgentName.Value
        oOutPreMain.BuyAgentContactorName = txtBuyAgentContactorName.Value
        oOutPreMain.TruckCompanyName = txtTruckCompanyName.Value
        oOutPreMain.CustomerCode = txtCustomerCode.Value
        oOutPreMain.TransportCode = txtTransportCode.Value
        oOutPreMain.OutPreMainOrder = txtOutPreMainOrder.Value
        oOutPreMain.OutPreBarCode = txtOutPreBarCode.Value
        oOutPreMain.InvoiceCode = txtInvoiceCode.Value
        oOutPreMain.PreCommitFlag = ctPreCommitFlag.Value
        oOutPreMain.PreCommitDate = dtPreCommitDate.Value
        oOutPreMain.PreCommitPersonNo = mtPreCommitPersonNo.Value
        oOutPreMain.PreConfirmFlag = ctPreConfirmFlag.Value
        oOutPreMain.PreConfirmDate = dtPreConfirmDate.Value
        oOutPreMain.PreConfirmPersonNo = mtPreConfirmPersonNo.Value
        oOutPreMain.OutPreMainFeeWT = nmOutPreMainFeeWT.Value
        oOutPreMain.OutPreMainPalletCount = nmOutPreMainPalletCount.Value
        oOutPreMain.OutPreMainCarType = ctOutPreMainCarType.Value
        oOutPreMain.OutPreMainCarNum = txtOutPreMainCarNum.Value
        oOutPreMain.OutPreMainDriverName = txtOutPreMainDriverName.Value
        oOutPreMain.OutPreMainDriverTel = txtOutPreMainDriverTel.Value
        oOutPreMain.PickingFlag = ctPickingFlag.Value
        oOutPreMain.PickingDate = dtPickingDate.Value
        oOutPreMain.PickingPerson = mtPickingPerson.Value

        oOutPreMain.OutFeePayType = ctOutFeePayType.Value
        oOutPreMain.OutFeeGrpNo = mtOutFeeGrpNo.Value
        oOutPreMain.BillCount = nmBillCount.Value
        oOutPreMain.MaxBillCount = nmMaxBillCount.Value
        oOutPreMain.SelectBillStatus = ctSelectBillStatus.Value

    End Sub

    ''' <summary>
    ''' Turns the grid's posted XML into one WMSOutPreItem per row element. Each cell is read from a
    ''' child element named c_ plus the column index, and column 0 holds the item key. oArr is
    ''' passed ByVal, but as a reference type the items added here are visible to the caller.
    ''' </summary>
    Private Sub SaveEditGrid(ByVal oArr As System.Collections.ArrayList)

        ' The raw grid XML is logged before parsing, so it is recorded even if LoadXml then
        ' rejects it.
        G_objService.Sys_WriteDebug("EditGrid_Data", CtlGridEdit1.FormXML)

        Dim xmlDoc As New System.Xml.XmlDocument

        ' Reused for every column lookup. A value of -1 means the grid has no such column, and
        ' that property is then left as loaded or defaulted.
        Dim lColIdx As Integer = -1

        ' With no resolver, LoadXml does not fetch external resources referenced by the posted
        ' XML.
        xmlDoc.XmlResolver = Nothing
        ' Malformed XML throws here and the exception leaves the click handler before the header
        ' is saved.
        xmlDoc.LoadXml(CtlGridEdit1.FormXML)
        Dim xmlEL As System.Xml.XmlElement
        xmlEL = xmlDoc.DocumentElement

        Dim oNodes As System.Xml.XmlNodeList
        ' Only direct children of the root named "row" are read; other elements are ignored.
        oNodes = xmlEL.SelectNodes("row")

        For I As Integer = 0 To oNodes.Count - 1
            Dim oNode As System.Xml.XmlNode
            oNode = oNodes.Item(I)

            Dim oObj As New WMSOutPreItem
            oObj.SetService(G_objService)
            ' A key above zero loads the stored item first, so columns missing from the grid keep
            ' their database values. A key of zero or less builds a new item.
            Dim lKeyID As Integer = G_objService.SB_MyVal(SubGetXMLValueByIdx(oNode, 0))
            If lKeyID > 0 Then
                oObj.LoadFromDB(lKeyID)
            End If

            ' The grid is looked up by column name on each row, so each property is filled only if
            ' the grid currently has that column.
            lColIdx = CtlGridEdit1.CvtColNameToIdx("OutPreItemCargoNo")
            If lColIdx >= 0 Then
                oObj.OutPreItemCargoNo = G_objService.SB_GetNo(SubGetXMLValueByIdx(oNode, lColIdx))
            End If

            lColIdx = CtlGridEdit1.CvtColNameToIdx("OutPreItemCargoName")
            If lColIdx >= 0 Then
                oObj.OutPreItemCargoName = SubGetXMLValueByIdx(oNode, lColIdx)
            End If

            lColIdx = CtlGridEdit1.CvtColNameToIdx("OutPreItemCode")
            If lColIdx >= 0 Then
                oObj.OutPreItemCode = SubGetXMLValueByIdx(oNode, lColIdx)
            End If

            lColIdx = CtlGridEdit1.CvtColNameToIdx("UnOutQty")
            If lColIdx >= 0 Then
                ' The grid's UnOutQty column is what feeds OutPreItemQty. That quantity later
                ' decides whether the row is saved at all.
                oObj.OutPreItemQty = G_objService.SB_MyVal(SubGetXMLValueByIdx(oNode, lColIdx))
            End If
            ' For new rows, MakeDefFromMaterial runs after cargo number, name, code and quantity
            ' are set. It runs before the remaining columns, so any of those later properties
            ' present in the grid replace whatever it assigned.
            If lKeyID < 1 Then
                oObj.MakeDefFromMaterial()
            End If

            lColIdx = CtlGridEdit1.CvtColNameToIdx("OutPreItemColor")
            If lColIdx >= 0 Then
                oObj.OutPreItemColor = SubGetXMLValueByIdx(oNode, lColIdx)
            End If

            lColIdx = CtlGridEdit1.CvtColNameToIdx("OutPreItemCargoModel")
            If lColIdx >= 0 Then
                oObj.OutPreItemCargoModel = SubGetXMLValueByIdx(oNode, lColIdx)
            End If

            lColIdx = CtlGridEdit1.CvtColNameToIdx("OutPreItemPri")
            If lColIdx >= 0 Then
                oObj.OutPreItemPri = G_objService.SB_MyVal(SubGetXMLValueByIdx(oNode, lColIdx))
            End If

            lColIdx = CtlGridEdit1.CvtColNameToIdx("OutPreItemAmount")
            If lColIdx >= 0 Then
                oObj.OutPreItemAmount = G_objService.SB_MyVal(SubGetXMLValueByIdx(oNode, lColIdx))
            End If

            lColIdx = CtlGridEdit1.CvtColNameToIdx("OutPreItemNote")
            If lColIdx >= 0 Then
                oObj.OutPreItemNote = SubGetXMLValueByIdx(oNode, lColIdx)
            End If

            lColIdx = CtlGridEdit1.CvtColNameToIdx("OutPreItemLength")
            If lColIdx >= 0 Then
                oObj.OutPreItemLength = G_objService.SB_MyVal(SubGetXMLValueByIdx(oNode, lColIdx))
            End If

            lColIdx = CtlGridEdit1.CvtColNameToIdx("OutPreItemWidth")
            If lColIdx >= 0 Then
                oObj.OutPreItemWidth = G_objService.SB_MyVal(SubGetXMLValueByIdx(oNode, lColIdx))
            End If

            lColIdx = CtlGridEdit1.CvtColNameToIdx("OutPreItemHeight")
            If lColIdx >= 0 Then
                oObj.OutPreItemHeight = G_objService.SB_MyVal(SubGetXMLValueByIdx(oNode, lColIdx))
            End If

            lColIdx = CtlGridEdit1.CvtColNameToIdx("OutPreItemVolumn")
            If lColIdx >= 0 Then
                oObj.OutPreItemVolumn = G_objService.SB_MyVal(SubGetXMLValueByIdx(oNode, lColIdx))
            End If

            lColIdx = CtlGridEdit1.CvtColNameToIdx("OutPreItemWeight")
            If lColIdx >= 0 Then
                oObj.OutPreItemWeight = G_objService.SB_MyVal(SubGetXMLValueByIdx(oNode, lColIdx))
            End If

            lColIdx = CtlGridEdit1.CvtColNameToIdx("OutPreItemTolWt")
            If lColIdx >= 0 Then
                oObj.OutPreItemTolWt = G_objService.SB_MyVal(SubGetXMLValueByIdx(oNode, lColIdx))
            End If

            lColIdx = CtlGridEdit1.CvtColNameToIdx("OutPreItemTolVol")
            If lColIdx >= 0 Then
                oObj.OutPreItemTolVol = G_objService.SB_MyVal(SubGetXMLValueByIdx(oNode, lColIdx))
            End If

            lColIdx = CtlGridEdit1.CvtColNameToIdx("OutPrePackageQty")
            If lColIdx >= 0 Then
                oObj.OutPrePackageQty = G_objService.SB_MyVal(SubGetXMLValueByIdx(oNode, lColIdx))
            End If

            lColIdx = CtlGridEdit1.CvtColNameToIdx("OutPreQtyPerPackage")
            If lColIdx >= 0 Then
                oObj.OutPreQtyPerPackage = G_objService.SB_MyVal(SubGetXMLValueByIdx(oNode, lColIdx))
            End If

            lColIdx = CtlGridEdit1.CvtColNameToIdx("OutPreItemNetWt")
            If lColIdx >= 0 Then
                oObj.OutPreItemNetWt = G_objService.SB_MyVal(SubGetXMLValueByIdx(oNode, lColIdx))
            End If

            lColIdx = CtlGridEdit1.CvtColNameToIdx("OutPreItemHSCode")
            If lColIdx >= 0 Then
                oObj.OutPreItemHSCode = SubGetXMLValueByIdx(oNode, lColIdx)
            End If

            lColIdx = CtlGridEdit1.CvtColNameToIdx("OutPreItemCodeNo")
            If lColIdx >= 0 Then
                oObj.OutPreItemCodeNo = SubGetXMLValueByIdx(oNode, lColIdx)
            End If

            lColIdx = CtlGridEdit1.CvtColNameToIdx("OutPreItemStyleNo")
            If lColIdx >= 0 Then
                oObj.OutPreItemStyleNo = SubGetXMLValueByIdx(oNode, lColIdx)
            End If

            lColIdx = CtlGridEdit1.CvtColNameToIdx("PackageName")
            If lColIdx >= 0 Then
                oObj.PackageName = SubGetXMLValueByIdx(oNode, lColIdx)
            End If

            lColIdx = CtlGridEdit1.CvtColNameToIdx("OutPreItemDesc")
            If lColIdx >= 0 Then
                oObj.OutPreItemDesc = SubGetXMLValueByIdx(oNode, lColIdx)
            End If

            lColIdx = CtlGridEdit1.CvtColNameToIdx("OutPreItemMatch1No")
            If lColIdx >= 0 Then
                oObj.OutPreItemMatch1No = SubGetXMLValueByIdx(oNode, lColIdx)
            End If

            lColIdx = CtlGridEdit1.CvtColNameToIdx("OutPreItemMatch2No")
            If lColIdx >= 0 Then
                oObj.OutPreItemMatch2No = SubGetXMLValueByIdx(oNode, lColIdx)
            End If

            lColIdx = CtlGridEdit1.CvtColNameToIdx("OutPreItemMatch3No")
            If lColIdx >= 0 Then
                oObj.OutPreItemMatch3No = SubGetXMLValueByIdx(oNode, lColIdx)
            End If

            lColIdx = CtlGridEdit1.CvtColNameToIdx("OutPreItemMatch4No")
            If lColIdx >= 0 Then
                oObj.OutPreItemMatch4No = SubGetXMLValueByIdx(oNode, lColIdx)
            End If

            lColIdx = CtlGridEdit1.CvtColNameToIdx("OutPreItemMatch5No")
            If lColIdx >= 0 Then
                oObj.OutPreItemMatch5No = SubGetXMLValueByIdx(oNode, lColIdx)
            End If

            oArr.Add(oObj)
        Next

    End Sub

    ''' <summary>
    ''' Returns the inner text of the child element "c_" &amp; lCol. For example, lCol 3 reads
    ''' element c_3. A missing cell yields an empty string, so a missing key column gives a key that
    ''' does not pass the lKeyID &gt; 0 check.
    ''' </summary>
    Function SubGetXMLValueByIdx(ByVal oNode As System.Xml.XmlNode, ByVal lCol As Integer) As String
        Dim strCol As String = "c_" & lCol

        Dim oItemNode As System.Xml.XmlNode

        oItemNode = oNode.SelectSingleNode(strCol)

        If Not (oItemNode Is Nothing) Then
            SubGetXMLValueByIdx = oItemNode.InnerText
        Else
            SubGetXMLValueByIdx = ""
        End If

    End Function

    Private Sub PrvCheck()
    End Sub

End Class
