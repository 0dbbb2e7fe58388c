' Creates a new inbound pre-receipt plan, made of a header and item rows, under the order named by
' the OrderBillID request value. Page_Load binds the header object to the shared service, reads
' the order ID and labels the save button. On save, SaveToObj copies the form controls into the
' header, and SaveEditGrid turns each row of the edit grid's XML into an item object. The header
' is then saved first so that its new InPreMainID can be stamped on new items, and the items are
' saved one by one. Success hands the record page URL for the new header to PageAfterSaveInit,
' while failure leaves a message in m_strErrorMsg.
Imports Newtonsoft.Json
Imports CalvoBex
Imports Fennoza.AWWMSMain.WMSInPreMain
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports WelraVio.SysPageBase
Partial Public Class WMSInPreMainRecNew
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' Header object for the plan. SaveToObj fills it and BtnSave_ServerClick saves it; after
    ''' SaveToDB its InPreMainID links the items and builds the follow-up URL.
    ''' </summary>
    Public oInPreMain As New Fennoza.AWWMSMain.WMSInPreMain

    ''' <summary>
    ''' Set from the request on every load, postbacks included, so the save handler uses the
    ''' OrderBillID sent with the current request.
    ''' </summary>
    Private lOrderBillID As Int32

    Public Sub New()
        ' Wires Load to Page_Load by hand, because Page_Load has no Handles clause.
        AddHandler Load, AddressOf Page_Load
    End Sub

    ''' <summary>
    ''' Binds oInPreMain to the service and takes the order (OrderBillID) that the new plan is saved under.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Binding happens on every request because Page_Load runs before postback event handlers
        ' such as BtnSave_ServerClick.
        oInPreMain.SetService(G_objService)
        lOrderBillID = G_objService.SB_MyVal(Request("OrderBillID"))
        ' Button text and tooltip come from the service's caption table by numeric ID rather than
        ' from fixed strings.
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
        ' PrvCheck is currently empty, so this call has no effect.
        Call PrvCheck()
    End Sub

    ''' <summary>
    ''' Save main form
    ''' </summary>
    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick

        Dim arrItem As ArrayList
        ' A positive m_lKeyID from the base page means an existing record is open; this page only
        ' creates, so the click is ignored.
        If m_lKeyID > 0 Then
            Exit Sub
        End If
        ' With no positive order ID, nothing is saved and no error message is set.
        If lOrderBillID > 0 Then
            oInPreMain.OrderBillID = lOrderBillID
            SaveToObj()
            ' The grid is parsed into item objects before any database write, so malformed grid
            ' XML throws from LoadXml before the header is saved.
            arrItem = New ArrayList()
            SaveEditGrid(arrItem)
            If oInPreMain.SaveToDB Then
                For I As Integer = 0 To arrItem.Count - 1
                    Dim oItem As Fennoza.AWWMSMain.WMSInPreItem = arrItem.Item(I)
                    ' Only items whose ObjStatus is INIT receive the new header's ID; others keep
                    ' the InPreMainID they already carry.
                    If oItem.ObjStatus = SysConst.SysObjStatusConstants.INIT Then
                        oItem.InPreMainID = oInPreMain.InPreMainID
                    End If
                    ' The loop stops at the first item that fails to save; later rows are not
                    ' attempted, and the item's own ErrorMessage is appended to the message.
                    If Not oItem.SaveToDB() Then
                        m_strErrorMsg = "Save Data Error!" & oItem.ErrorMessage
                        Exit Sub
                    End If
                Next
                ' This is reached only after the header and every item have saved successfully;
                ' the MainKey parameter carries the new header ID.
                PageAfterSaveInit("", "WMSInPreMainRec.aspx?MainKey=" & oInPreMain.InPreMainID, 2)
            Else
                ' The header failed to save, so no items are written.
                m_strErrorMsg = "Save Data Error!" & oInPreMain.ErrorMessage
            End If
        End If

    End Sub

    ''' <summary>
    ''' Copies each form control's Value straight onto the header property of the same meaning; any
    ''' conversion is left to the property types. OrderBillID is taken from the request value read
    ''' in Page_Load, not from a control.
    ''' </summary>
    Private Sub SaveToObj()
        oInPreMain.OrderBillID = lOrderBillID
        oInPreMain.InPreMainCode = txtInPreMainCode.Value
        oInPreMain.InPreMainNote = txtInPreMainNote.Value
        oInPreMain.MakingDate = dtMakingDate.Value
        oInPreMain.MakingPersonNo = mtMakingPersonNo.Value
        oInPreMain.DepartmentNo = mtDepartmentNo.Value
        oInPreMain.InPreMainFlowNo = txtInPreMainFlowNo.Value
        oInPreMain.WareHouseNo = mtWareHouseNo.Value
        oInPreMain.PreVenderNo = mtPreVenderNo.Value
        oInPreMain.InPreCustomerNo = mtInPreCustomerNo.Value
        oInPreMain.InPreMainType = ctInPreMainType.Value
        oInPreMain.VenderContactor = mtVenderContactor.Value
        oInPreMain.VenderTel = txtVenderTel.Value
        oInPreMain.VenderFax = txtVenderFax.Value
        oInPreMain.VenderEmail = txtVenderEmail.Value
        oInPreMain.CustomerContactor = mtCustomerContactor.Value
        oInPreMain.CustomerTel = txtCustomerTel.Value
        oInPreMain.CustomerFax = txtCustomerFax.Value
        oInPreMain.CustomerEmail = txtCustomerEmail.Value
        oInPreMain.InPreContractCode = txtInPreContractCode.Value
        oInPreMain.OrderInDate = dtOrderInDate.Value
        oInPreMain.BuyAgentNo = mtBuyAgentNo.Value
        oInPreMain.BuyAgentContactor = mtBuyAgentContactor.Value
        oInPreMain.BuyAgentTel = txtBuyAgentTel.Value
        oInPreMain.BuyAgentFax = txtBuyAgentFax.Value
        oInPreMain.BuyAgentEmail = txtBuyAgentEmail.Value
        oInPreMain.BuyAgentName = txtBuyAgentName.Value
        oInPreMain.PreVenderName = txtPreVenderName.Value
        oInPreMain.BuyAgentContactorName = txtBuyAgentContactorName.Value
        oInPreMain.VenderContactorName = txtVenderContactorName.Value
        oInPreMain.TruckCompanyName = txtTruckCompanyName.Value
        oInPreMain.CustomerCode = txtCustomerCode.Value
        oInPreMain.TransportCode = txtTransportCode.Value
        oInPreMain.InPreMainOrder = txtInPreMainOrder.Value
        oInPreMain.InPreBarCode = txtInPreBarCode.Value
        oInPreMain.InvoiceCode = txtInvoiceCode.Value

        ' Driver, vehicle, weight and fee/cost group fields sit in the same header and are saved
        ' with it.
        oInPreMain.InPreMainDriveName = txtInPreMainDriveName.Value
        oInPreMain.InPreMainDriveTel = txtInPreMainDriveTel.Value
        oInPreMain.InPreMainCarNum = txtInPreMainCarNum.Value
        oInPreMain.InPreMainFeeWT = txtInPreMainFeeWT.Value
        oInPreMain.InFeeGrpNo = mtInFeeGrpNo.Value
        oInPreMain.InFeePayType = ctInFeePayType.Value
        oInPreMain.InPreMainCarType = ctInPreMainCarType.Value
        oInPreMain.InCostGrpNo = mtInCostGrpNo.Value
    End Sub
    ''' <summary>
    ''' Save edit grid
    ''' </summary>
    Private Sub SaveEditGrid(oArr As ArrayList)
        ' Writes the raw grid XML to the debug log before parsing, so the exact posted rows can be
        ' inspected when a save goes wrong.
        G_objService.Sys_WriteDebug("EditGrid_Data", Me.CtlGridEdit1.FormXML)
        Dim lCol As Integer = -1
        Dim oXMLDoc As New System.Xml.XmlDocument
        ' The grid XML is expected to hold "row" elements directly under the root, each with cells
        ' named c_0, c_1 and so on; the row list is taken from the root's direct "row" children.
        oXMLDoc.LoadXml(Me.CtlGridEdit1.FormXML)
        Dim objRoot As System.Xml.XmlElement = oXMLDoc.DocumentElement
        Dim objList As System.Xml.XmlNodeList = objRoot.SelectNodes("row")
        For I As Int32 = 0 To objList.Count - 1
            Dim oNode As System.Xml.XmlNode = objList.Item(I)
            Dim oItem As New Fennoza.AWWMSMain.WMSInPreItem
            ' Each item is bound to the service before LoadFromDB or MakeDefFromMaterial is called
            ' on it.
            oItem.SetService(G_objService)
            'get id info
            Dim lItemID As Int32 = G_objService.SB_MyVal(SubGetXMLValueByIdx(oNode, 0))
            If lItemID > 0 Then
                oItem.LoadFromDB(lItemID)
            End If
            ' CvtColNameToIdx maps a grid column name to its cell index. A negative result means
            ' the column is absent, and the property then keeps its loaded or default value.
            lCol = Me.CtlGridEdit1.CvtColNameToIdx("InPreItemCargoNo")
            If lCol >= 0 Then
                oItem.InPreItemCargoNo = G_objService.SB_GetNo(SubGetXMLValueByIdx(oNode, lCol))
            End If
            lCol = Me.CtlGridEdit1.CvtColNameToIdx("InPreItemCargoName")
            If lCol >= 0 Then
                oItem.InPreItemCargoName = SubGetXMLValueByIdx(oNode, lCol)
            End If
            lCol = Me.CtlGridEdit1.CvtColNameToIdx("InPreItemCode")
            If lCol >= 0 Then
                oItem.InPreItemCode = SubGetXMLValueByIdx(oNode, lCol)
            End If
            ' The grid's UnInQty column feeds InPreItemQty; the names differ.
            lCol = Me.CtlGridEdit1.CvtColNameToIdx("UnInQty")
            If lCol >= 0 Then
                oItem.InPreItemQty = G_objService.SB_MyVal(SubGetXMLValueByIdx(oNode, lCol))
            End If
            ' MakeDefFromMaterial runs after cargo number, name, code and quantity are set but
            ' before the remaining columns. Any default it sets for those later fields is then
            ' overwritten by grid values when the columns exist.
            If lItemID < 1 Then
                'for new item
                oItem.MakeDefFromMaterial()
            End If
            lCol = Me.CtlGridEdit1.CvtColNameToIdx("InPreItemColor")
            If lCol >= 0 Then
                oItem.InPreItemColor = SubGetXMLValueByIdx(oNode, lCol)
            End If
            lCol = Me.CtlGridEdit1.CvtColNameToIdx("InPreItemCargoModel")
            If lCol >= 0 Then
                oItem.InPreItemCargoModel = SubGetXMLValueByIdx(oNode, lCol)
            End If
            lCol = Me.CtlGridEdit1.CvtColNameToIdx("InPreItemPri")
            If lCol >= 0 Then
                oItem.InPreItemPri = G_objService.SB_MyVal(SubGetXMLValueByIdx(oNode, lCol))
            End If
            lCol = Me.CtlGridEdit1.CvtColNameToIdx("InPreItemAmount")
            If lCol >= 0 Then
                oItem.InPreItemAmount = G_objService.SB_MyVal(SubGetXMLValueByIdx(oNode, lCol))
            End If
            lCol = Me.CtlGridEdit1.CvtColNameToIdx("InPreItemNote")
            If lCol >= 0 Then
                oItem.InPreItemNote = SubGetXMLValueByIdx(oNode, lCol)
            End If
            lCol = Me.CtlGridEdit1.CvtColNameToIdx("InPreItemLength")
            If lCol >= 0 Then
                oItem.InPreItemLength = G_objService.SB_MyVal(SubGetXMLValueByIdx(oNode, lCol))
            End If
            lCol = Me.CtlGridEdit1.CvtColNameToIdx("InPreItemWidth")
            If lCol >= 0 Then
                oItem.InPreItemWidth = G_objService.SB_MyVal(SubGetXMLValueByIdx(oNode, lCol))
            End If
            lCol = Me.CtlGridEdit1.CvtColNameToIdx("InPreItemHeight")
            If lCol >= 0 Then
                oItem.InPreItemHeight = G_objService.SB_MyVal(SubGetXMLValueByIdx(oNode, lCol))
            End If
            lCol = Me.CtlGridEdit1.CvtColNameToIdx("InPreItemVolumn")
            If lCol >= 0 Then
                oItem.InPreItemVolumn = G_objService.SB_MyVal(SubGetXMLValueByIdx(oNode, lCol))
            End If
            lCol = Me.CtlGridEdit1.CvtColNameToIdx("InPreItemWeight")
            If lCol >= 0 Then
                oItem.InPreItemWeight = G_objService.SB_MyVal(SubGetXMLValueByIdx(oNode, lCol))
            End If
            lCol = Me.CtlGridEdit1.CvtColNameToIdx("InPreItemTolWt")
            If lCol >= 0 Then
                oItem.InPreItemTolWt = G_objService.SB_MyVal(SubGetXMLValueByIdx(oNode, lCol))
            End If
            lCol = Me.CtlGridEdit1.CvtColNameToIdx("InPreItemTolVol")
            If lCol >= 0 Then
                oItem.InPreItemTolVol = G_objService.SB_MyVal(SubGetXMLValueByIdx(oNode, lCol))
            End If
            lCol = Me.CtlGridEdit1.CvtColNameToIdx("InPrePackageQty")
            If lCol >= 0 Then
                oItem.InPrePackageQty = G_objService.SB_MyVal(SubGetXMLValueByIdx(oNode, lCol))
            End If
            lCol = Me.CtlGridEdit1.CvtColNameToIdx("InPreQtyPerPackage")
            If lCol >= 0 Then
                oItem.InPreQtyPerPackage = G_objService.SB_MyVal(SubGetXMLValueByIdx(oNode, lCol))
            End If
            lCol = Me.CtlGridEdit1.CvtColNameToIdx("InPreItemNetWt")
            If lCol >= 0 Then
                oItem.InPreItemNetWt = G_objService.SB_MyVal(SubGetXMLValueByIdx(oNode, lCol))
            End If
            lCol = Me.CtlGridEdit1.CvtColNameToIdx("InPreItemStatus")
            If lCol >= 0 Then
                oItem.InPreItemStatus = G_objService.SB_MyVal(SubGetXMLValueByIdx(oNode, lCol))
            End If
            lCol = Me.CtlGridEdit1.CvtColNameToIdx("InPrePCSPerPallet")
            If lCol >= 0 Then
                oItem.InPrePCSPerPallet = G_objService.SB_MyVal(SubGetXMLValueByIdx(oNode, lCol))
            End If
            lCol = Me.CtlGridEdit1.CvtColNameToIdx("InPreItemHSCode")
            If lCol >= 0 Then
                oItem.InPreItemHSCode = SubGetXMLValueByIdx(oNode, lCol)
            End If
            lCol = Me.CtlGridEdit1.CvtColNameToIdx("LocationNote")
            If lCol >= 0 Then
                oItem.LocationNote = SubGetXMLValueByIdx(oNode, lCol)
            End If
            lCol = Me.CtlGridEdit1.CvtColNameToIdx("InPreItemCodeNo")
            If lCol >= 0 Then
                oItem.InPreItemCodeNo = SubGetXMLValueByIdx(oNode, lCol)
            End If
            lCol = Me.CtlGridEdit1.CvtColNameToIdx("InPreItemStyleNo")
            If lCol >= 0 Then
                oItem.InPreItemStyleNo = SubGetXMLValueByIdx(oNode, lCol)
            End If
            lCol = Me.CtlGridEdit1.CvtColNameToIdx("PackageName")
            If lCol >= 0 Then
                oItem.PackageName = SubGetXMLValueByIdx(oNode, lCol)
            End If
            lCol = Me.CtlGridEdit1.CvtColNameToIdx("InPreItemMatch1No")
            If lCol >= 0 Then
                oItem.InPreItemMatch1No = SubGetXMLValueByIdx(oNode, lCol)
            End If
            lCol = Me.CtlGridEdit1.CvtColNameToIdx("InPreItemMatch2No")
            If lCol >= 0 Then
                oItem.InPreItemMatch2No = SubGetXMLValueByIdx(oNode, lCol)
            End If
            lCol = Me.CtlGridEdit1.CvtColNameToIdx("InPreItemMatch3No")
            If lCol >= 0 Then
                oItem.InPreItemMatch3No = SubGetXMLValueByIdx(oNode, lCol)
            End If
            lCol = Me.CtlGridEdit1.CvtColNameToIdx("InPreItemMatch4No")
            If lCol >= 0 Then
                oItem.InPreItemMatch4No = SubGetXMLValueByIdx(oNode, lCol)
            End If
            lCol = Me.CtlGridEdit1.CvtColNameToIdx("InPreItemMatch5No")
            If lCol >= 0 Then
                oItem.InPreItemMatch5No = SubGetXMLValueByIdx(oNode, lCol)
            End If

            ' Every row is added, even if no named column matched; saving and linking to the
            ' header happen later in BtnSave_ServerClick.
            oArr.Add(oItem)

        Next
    End Sub

    ''' <summary>
    ''' Builds the child element name from the index: for lCol 3 it selects the direct child "c_3"
    ''' and returns its InnerText. A missing cell returns an empty string instead of Nothing, so
    ''' callers can always pass the result on.
    ''' </summary>
    Public Function SubGetXMLValueByIdx(oNode As System.Xml.XmlNode, lCol As Integer) As String

        Dim objNode As System.Xml.XmlNode = oNode.SelectSingleNode("c_" & lCol)
        If objNode IsNot Nothing Then
            Return objNode.InnerText
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Called at the end of every Page_Load, but its body is empty.
    ''' </summary>
    Private Sub PrvCheck()

    End Sub


End Class
