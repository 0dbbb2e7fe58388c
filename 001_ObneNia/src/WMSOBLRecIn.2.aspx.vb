Imports System.Web

''' <summary>
''' Creates one new order from the form and its cargo grid. The save button runs DoSave, which
''' checks the dates, resets and stamps oOBL, copies the controls into it through SaveToObj and
''' saves it. Only after that does it turn the grid's posted XML into item objects and save them
''' against the new order's ID.
''' </summary>
Public Class WMSOBLRecInNew
    Inherits WelraVio.SysPageBase

    '包装XML成类
    Public oOBL As New AWSvcMain.SvcCBWholeBill

    '返回主键
    Public lMainKey As String

    Public strDepartmentNo As String   ''操作部门

    Public lOpType As Integer   '1 add 2 update
    Public lOrderType As Integer    '1 EX  2 IM

    ''' <summary>
    ''' The constructor hooks Page_Load to the Load event, so the handler runs on every request
    ''' without a Handles clause.
    ''' </summary>
    Public Sub New()
        AddHandler Load, AddressOf Page_Load
    End Sub

    ''' <summary>
    ''' Binds the order to the service and takes MainKey from the request; the first request shows the
    ''' stored order or the blank new one.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oOBL.SetService(G_objService)
        lMainKey = CStr(G_objService.SB_MyVal(Request("MainKey")))
        If Not IsPostBack Then
            If CDbl(lMainKey) > 0 Then
                If oOBL.LoadFromDB(CInt(lMainKey)) Then
                    Call ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" & oOBL.ErrorMessage
                End If
            Else
                Call ShowFrObj()
            End If
        End If
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
    End Sub

#Region "按钮事件"
    ''' <summary>
    ''' The Boolean from DoSave is discarded here, so a failed date check shows up only through what
    ''' DoSave puts in m_strErrorMsg.
    ''' </summary>
    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub
    ''' <summary>
    ''' The steps run in a fixed order: date check, clear, fixed stamps, generated code, SaveToObj,
    ''' header save, then grid items. The items need the header's OrderBillID, so they can only be
    ''' linked after the header save.
    ''' </summary>
    Private Function DoSave() As Boolean
        '检查，针对日期
        If dtStockDate.Value > dtStockCutDate.Value Then
            ' The comparison is strict, so equal dates pass. For example, a stock date of the 10th
            ' with a cut date of the 8th stops here, before oOBL is cleared or anything is saved.
            m_strErrorMsg = "进仓日期不可大于截仓日期"
            Return False
        End If

        ' Clearing first keeps values from any earlier use of this object out of the new order.
        ' The fixed stamps below must come after this call or they would be wiped.
        oOBL.ClearData()
        '设置订单类型  --------------------------
        oOBL.Obj_OrderBill.AirSeaType = 30
        oOBL.Obj_OrderBill.ImExType = 0
        oOBL.Obj_OrderBill.WholePartType = 1101   '1101
        oOBL.Obj_OrderBill.OBLInnerType = 200
        ' SaveToObj runs later and assigns DepartmentNo, MakingPersonNo and MakingDate from
        ' mtHDepNo, mtMakingPersonNo and dtMakingDate. The values set on these lines are therefore
        ' replaced by whatever those controls hold.
        oOBL.Obj_OrderBill.DepartmentNo = G_objService.LG_GetParaStr(100)
        oOBL.Obj_OrderBill.MakingDate = Now
        oOBL.Obj_OrderBill.MakingPersonNo = G_objService.LG_GetParaStr(101)
        oOBL.Obj_OrderBill.SysInitTruckBill = True

        '装载数据
        oOBL.Obj_OrderBill.OrderBillCode = G_objService.FL_GenerateFlowNo(1020, "")
        ' SaveToObj copies txtOrderBillCode back into OrderBillCode. Writing the generated number
        ' into the text box first is what keeps it; without this line the box's old content would
        ' replace it.
        txtOrderBillCode.Value = oOBL.Obj_OrderBill.OrderBillCode
        SaveToObj()
        ' Grid rows are parsed and saved only when the header save returns True. OrderBillID is
        ' read only after this call.
        If oOBL.SaveToDB = True Then
            Dim oArr As New ArrayList
            '存储到数据库
            '---------------------------------------
            Dim i As Integer
            Dim oItem As Fennoza.AWWMSMain.WMSInPreItem
            ' The ArrayList is passed as a reference, so the items SaveEditGrid adds are visible
            ' here, in grid-row order.
            SaveEditGrid(oArr)
            For i = 0 To oArr.Count - 1
                oItem = oArr(i)

                '保存到数据库
                If oItem.ObjStatus = 0 Then
                    ' Only items whose ObjStatus is 0 are given the new order's ID. Items with any
                    ' other status keep whatever OrderBillID they already carry, for instance from
                    ' LoadFromDB.
                    oItem.OrderBillID = oOBL.Obj_OrderBill.OrderBillID
                End If

                ' Rows are parsed for every grid line, but only those with a quantity above zero
                ' are written. A row whose UnInQty is 0 is silently dropped.
                If oItem.InPreItemQty > 0 Then
                    oItem.SaveToDB()
                End If
            Next
            ' After a full save the page is sent to its own URL with MainKey set to the new
            ' order's ID.
            PageAfterSaveInit("", "WMSOBLRecIn.aspx?MainKey=" & oOBL.Obj_OrderBill.OrderBillID.ToString, 2)
            Return True
        Else
            m_strErrorMsg = "Save Data Error!" & oOBL.ErrorMessage
        End If

    End Function
#End Region

    '返回到WebForm
    Private Sub ShowFrObj()


        ' Copies oOBL's sub-objects back into the controls, the inverse of SaveToObj. It also
        ' fills display fields that SaveToObj never reads, such as the quantity and sub-quantity
        ' counts and MBarCode.
        txtOrderBillCode.Value = oOBL.Obj_OrderBill.OrderBillCode
        txtCustomerCode.Value = oOBL.Obj_Customer.CustomerCode
        txtDRCode.Value = oOBL.Obj_OrderBill.DRCode

        ctStkGetType.Value = oOBL.Obj_Stock.StkGetType
        mtCustomerNo.Value = oOBL.Obj_Customer.CustomerNo
        mtStockCompanyNo.Value = oOBL.Obj_Stock.StockCompanyNo
        mtContactorNo.Value = oOBL.Obj_Customer.ContactorNo
        txtTel.Value = oOBL.Obj_Customer.Tel
        txtFax.Value = oOBL.Obj_Customer.Fax

        mtTo1.Value = oOBL.Obj_Air.To1
        mtTruckCompanyNo.Value = oOBL.Obj_Truck.TruckCompanyNo
        txtTruckCompanyEmail.Value = oOBL.Obj_Truck.TruckCompanyEmail
        ctTranSportType.Value = oOBL.Obj_Truck.TransportType
        ctTruckCarType.Value = oOBL.Obj_Truck.TruckCarType
        txtTruckCode.Value = oOBL.Obj_Truck.TruckCode
        txtTruckDriverName.Value = oOBL.Obj_Truck.TruckDriverName
        txtTruckCompanyTel.Value = oOBL.Obj_Truck.TruckCompanyTel

        nmQuantityCount.Value = oOBL.Obj_Quantity.QuantityCount
        nmWeightCount.Value = oOBL.Obj_Quantity.WeightCount
        nmVolumnCount.Value = oOBL.Obj_Quantity.VolumnCount
        nmNewWtCount.Value = oOBL.Obj_Quantity.NewWtCount
        nmFeeWeightCount.Value = oOBL.Obj_Quantity.FeeWeightCount
        dtStockDate.Value = oOBL.Obj_Stock.StockDate

        nmSubQtyQuantityCount.Value = oOBL.Obj_SubQty.QuantityCount
        nmSubQtyWeightCount.Value = oOBL.Obj_SubQty.WeightCount
        nmSubQtyVolumnCount.Value = oOBL.Obj_SubQty.VolumnCount
        dtStockCutDate.Value = oOBL.Obj_Stock.StockCutDate

        '小订单编号
        txtSubOrderbillCode.Value = oOBL.Obj_OrderBill.SubOrderBillCode
        '订单编号
        txtVessleCode.Value = oOBL.Obj_OrderBill.VessleCode
        '发票抬头
        txtInvoHead.Value = oOBL.Obj_Customer.InvoHead
        '操作部门
        mtHDepNo.Value = oOBL.Obj_OrderBill.DepartmentNo


        '发货人编号
        mtShipperNo.Value = oOBL.Obj_Shipper.ShipperNo
        '收货人编号
        mtConsigneeNo.Value = oOBL.Obj_Shipper.ConsigneeNo
        '发货人
        txtShipper.Value = oOBL.Obj_Shipper.Shipper
        '收货人
        txtConsignee.Value = oOBL.Obj_Shipper.Consignee


        '备注
        txtMBLNote.Value = oOBL.Obj_OrderBill.MBLNote
        '制单人编号
        mtMakingPersonNo.Value = oOBL.Obj_OrderBill.MakingPersonNo
        '制单日期
        dtMakingDate.Value = oOBL.Obj_OrderBill.MakingDate

        ''订舱信息
        ctFreightPayType.Value = oOBL.Obj_Air.FreightPayType
        mtTo2.Value = oOBL.Obj_Air.To2

        txtMBarCode.Value = oOBL.Obj_OrderBill.MBarCode
        txtPreCarriage.Value = oOBL.Obj_Port.PreCarriage
        txtVessleName.Value = oOBL.Obj_OrderBill.VessleName
        dtShippingDate.Value = oOBL.Obj_OrderBill.ShippingDate

        mtPortRegionNo.Value = oOBL.Obj_Port.PortRegionNo

        txtAllContainerChar.Value = oOBL.Obj_Sea.AllContainerChar '总箱数 海运信息


        '报关信息
        ctCustomDestType.Value = oOBL.Obj_Custom.CustomDestType '报关类型
        '过海关日期
        dtOverPortDate.Value = oOBL.Obj_Custom.OverPortDate
        '赲单联系人
        txtDocGetContactor.Value = oOBL.Obj_Custom.DocGetContactor '提单通知人
        '报关代理
        mtCustomAgentNo.Value = oOBL.Obj_Custom.CustomAgentNo
        '报关服务
        ctCustomResultType.Value = oOBL.Obj_Custom.CustomResultType '清关状态

    End Sub

    '将界面上的数据保存到obj 数据保存为字段显示的值
    Private Sub SaveToObj()
        ' Copies each control into its oOBL field. It does not write back QuantityCount,
        ' WeightCount, VolumnCount, the three SubQty counts or MBarCode, so edits to those
        ' controls are not saved through this method.
        oOBL.Obj_OrderBill.OrderBillCode = txtOrderBillCode.Value
        oOBL.Obj_Customer.CustomerCode = txtCustomerCode.Value
        oOBL.Obj_OrderBill.DRCode = txtDRCode.Value
        oOBL.Obj_Stock.StkGetType = ctStkGetType.Value
        oOBL.Obj_Customer.CustomerNo = mtCustomerNo.Value
        oOBL.Obj_Stock.StockCompanyNo = mtStockCompanyNo.Value
        oOBL.Obj_Customer.ContactorNo = mtContactorNo.Value
        oOBL.Obj_Customer.Tel = txtTel.Value
        oOBL.Obj_Customer.Fax = txtFax.Value

        oOBL.Obj_Air.To1 = mtTo1.Value
        oOBL.Obj_Truck.TruckCompanyNo = mtTruckCompanyNo.Value
        oOBL.Obj_Truck.TruckCompanyEmail = txtTruckCompanyEmail.Value
        oOBL.Obj_Truck.TransportType = ctTranSportType.Value
        oOBL.Obj_Truck.TruckCarType = ctTruckCarType.Value
        oOBL.Obj_Truck.TruckCode = txtTruckCode.Value
        oOBL.Obj_Truck.TruckDriverName = txtTruckDriverName.Value
        oOBL.Obj_Truck.TruckCompanyTel = txtTruckCompanyTel.Value

        ' These two dates are the same control values that DoSave compared before calling this
        ' method, so the stored stock date is never later than the cut date.
        oOBL.Obj_Stock.StockDate = dtStockDate.Value

        oOBL.Obj_Stock.StockCutDate = dtStockCutDate.Value

        oOBL.Obj_OrderBill.SubOrderBillCode = txtSubOrderbillCode.Value
        oOBL.Obj_OrderBill.VessleCode = txtVessleCode.Value

        oOBL.Obj_Customer.InvoHead = txtInvoHead.Value
        oOBL.Obj_OrderBill.DepartmentNo = mtHDepNo.Value


        oOBL.Obj_Shipper.ShipperNo = mtShipperNo.Value
        oOBL.Obj_Shipper.ConsigneeNo = mtConsigneeNo.Value
        oOBL.Obj_Shipper.Shipper = txtShipper.Value
        oOBL.Obj_Shipper.Consignee = txtConsignee.Value

        oOBL.Obj_OrderBill.MBLNote = txtMBLNote.Value
        oOBL.Obj_OrderBill.MakingPersonNo = mtMakingPersonNo.Value
        ' This replaces the Now stamp DoSave set just before, so the saved making date is whatever
        ' dtMakingDate holds.
        oOBL.Obj_OrderBill.MakingDate = dtMakingDate.Value

        ''订舱信息
        oOBL.Obj_Air.FreightPayType = ctFreightPayType.Value
        oOBL.Obj_Air.To2 = mtTo2.Value

        oOBL.Obj_Port.PreCarriage = txtPreCarriage.Value
        oOBL.Obj_OrderBill.VessleName = txtVessleName.Value
        oOBL.Obj_OrderBill.ShippingDate = dtShippingDate.Value

        oOBL.Obj_Port.PortRegionNo = mtPortRegionNo.Value

        oOBL.Obj_Sea.AllContainerChar = txtAllContainerChar.Value      '总箱数 海运信息

        oOBL.Obj_Custom.CustomDestType = ctCustomDestType.Value '报关类型
        oOBL.Obj_Custom.OverPortDate = dtOverPortDate.Value
        '赲单联系人
        oOBL.Obj_Custom.DocGetContactor = txtDocGetContactor.Value  '提单通知人
        oOBL.Obj_Custom.CustomAgentNo = mtCustomAgentNo.Value '报关代理
        oOBL.Obj_Custom.CustomResultType = ctCustomResultType.Value '清关状态

        oOBL.Obj_Quantity.NewWtCount = nmNewWtCount.Value
        oOBL.Obj_Quantity.FeeWeightCount = nmFeeWeightCount.Value

    End Sub

    ''' <summary>
    ''' Each row element of the grid XML becomes one item object. Cells are child elements named c_
    ''' plus the column index, and CvtColNameToIdx turns a column name into that index. A column
    ''' that is missing from the grid gives a negative index, and the matching property keeps its
    ''' loaded or default value.
    ''' </summary>
    Private Sub SaveEditGrid(ByVal oArr As ArrayList)
        Dim lColIdx As Integer = -1
        Dim lCatoNameType As Integer




        lCatoNameType = 0


        ' The raw posted grid XML is written to the debug log before it is parsed.
        G_objService.Sys_WriteDebug("EditGrid_Data", CtlGridEdit1.FormXML)
        '生成OBJ
        Dim oNode As System.Xml.XmlNode
        Dim oNodeList As System.Xml.XmlNodeList
        Dim oXMLDOC As New System.Xml.XmlDocument
        ' With no resolver, loading the posted XML does not fetch external resources it may
        ' reference.
        oXMLDOC.XmlResolver = Nothing
        oXMLDOC.LoadXml(CtlGridEdit1.FormXML)
        Dim oRoot As System.Xml.XmlElement = oXMLDOC.DocumentElement
        Dim oItem As Fennoza.AWWMSMain.WMSInPreItem
        ' Only direct row children of the root are read. An empty grid yields no items, and DoSave
        ' then saves the header alone.
        oNodeList = oRoot.SelectNodes("row")
        Dim i As Integer
        ' Every row is added to oArr whatever its quantity; the zero-quantity filter is applied
        ' later in DoSave.
        For i = 0 To oNodeList.Count - 1
            oNode = oNodeList.Item(i)
            oItem = New Fennoza.AWWMSMain.WMSInPreItem
            ' The service is attached before any load or save call on the item.
            oItem.SetService(G_objService)
            Dim lRowID As Integer
            ' Cell 0 holds an existing item ID. For example, "57" loads item 57 and the cells
            ' below overwrite its loaded values, while 0 or less leaves a fresh item with
            ' defaults.
            lRowID = G_objService.SB_MyVal(SubGetXMLValueByIdx(oNode, 0))
            If lRowID > 0 Then
                oItem.LoadFromDB(lRowID)
            End If

            '数据赋值
            '-------------------------------------------------------------------------------
            lColIdx = CtlGridEdit1.CvtColNameToIdx("InPreItemCargoNo")
            If lColIdx >= 0 Then

                ' The cargo number is stored even when no material matches it. In that case the
                ' cargo name keeps its loaded or default value.
                oItem.InPreItemCargoNo = G_objService.SB_GetNo(SubGetXMLValueByIdx(oNode, lColIdx))
                ' Single quotes in the number are doubled so the value stays inside the SQL string
                ' literal.
                Dim oRecord As ADODB.Recordset = G_objService.DB_ExecSelectSQL("SELECT * FROM MTMaterial where MaterialNo='" & Replace(G_objService.SB_GetNo(SubGetXMLValueByIdx(oNode, lColIdx)), "'", "''") & "' ", False)
                ' Only the first matching MTMaterial record is read, for its MaterialNameC and
                ' CustomType.
                If oRecord.EOF = False Then
                    oItem.InPreItemCargoName = G_objService.SB_MyTrim(oRecord.Fields.Item("MaterialNameC").Value)
                    lCatoNameType = G_objService.SB_MyVal(oRecord.Fields.Item("CustomType").Value)
                End If
                oRecord.Close()
            End If

            lColIdx = CtlGridEdit1.CvtColNameToIdx("UnInQty")
            If CtlGridEdit1.CvtColNameToIdx("UnInQty") >= 0 Then
                ' This UnInQty value becomes InPreItemQty, the value DoSave checks to decide
                ' whether the item is saved at all.
                oItem.InPreItemQty = G_objService.SB_MyVal(SubGetXMLValueByIdx(oNode, lColIdx))
            End If

            lColIdx = CtlGridEdit1.CvtColNameToIdx("InPreItemPri")
            If CtlGridEdit1.CvtColNameToIdx("InPreItemPri") >= 0 Then
                oItem.InPreItemPri = G_objService.SB_MyVal(SubGetXMLValueByIdx(oNode, lColIdx))
            End If
            lColIdx = CtlGridEdit1.CvtColNameToIdx("InPreItemAmount")
            If CtlGridEdit1.CvtColNameToIdx("InPreItemAmount") >= 0 Then
                oItem.InPreItemAmount = G_objService.SB_MyVal(SubGetXMLValueByIdx(oNode, lColIdx))
            End If
            lColIdx = CtlGridEdit1.CvtColNameToIdx("InPreItemLength")
            If CtlGridEdit1.CvtColNameToIdx("InPreItemLength") >= 0 Then
                oItem.InPreItemLength = G_objService.SB_MyVal(SubGetXMLValueByIdx(oNode, lColIdx))
            End If
            lColIdx = CtlGridEdit1.CvtColNameToIdx("InPreItemWidth")
            If CtlGridEdit1.CvtColNameToIdx("InPreItemWidth") >= 0 Then
                oItem.InPreItemWidth = G_objService.SB_MyVal(SubGetXMLValueByIdx(oNode, lColIdx))
            End If
            lColIdx = CtlGridEdit1.CvtColNameToIdx("InPreItemHeight")
            If CtlGridEdit1.CvtColNameToIdx("InPreItemHeight") >= 0 Then
                oItem.InPreItemHeight = G_objService.SB_MyVal(SubGetXMLValueByIdx(oNode, lColIdx))
            End If
            lColIdx = CtlGridEdit1.CvtColNameToIdx("InPreItemVolumn")
            If CtlGridEdit1.CvtColNameToIdx("InPreItemVolumn") >= 0 Then
                oItem.InPreItemVolumn = G_objService.SB_MyVal(SubGetXMLValueByIdx(oNode, lColIdx))
            End If
            lColIdx = CtlGridEdit1.CvtColNameToIdx("InPreItemNote")
            If CtlGridEdit1.CvtColNameToIdx("InPreItemNote") >= 0 Then
                oItem.InPreItemNote = G_objService.SB_MyTrim(SubGetXMLValueByIdx(oNode, lColIdx))
            End If
            lColIdx = CtlGridEdit1.CvtColNameToIdx("InPreItemWeight")
            If CtlGridEdit1.CvtColNameToIdx("InPreItemWeight") >= 0 Then
                oItem.InPreItemWeight = G_objService.SB_MyVal(SubGetXMLValueByIdx(oNode, lColIdx))
            End If
            lColIdx = CtlGridEdit1.CvtColNameToIdx("InPreItemTolWt")
            If CtlGridEdit1.CvtColNameToIdx("InPreItemTolWt") >= 0 Then
                oItem.InPreItemTolWt = G_objService.SB_MyVal(SubGetXMLValueByIdx(oNode, lColIdx))
            End If

            lColIdx = CtlGridEdit1.CvtColNameToIdx("InPreItemTolVol")
            If CtlGridEdit1.CvtColNameToIdx("InPreItemTolVol") >= 0 Then
                oItem.InPreItemTolVol = G_objService.SB_MyVal(SubGetXMLValueByIdx(oNode, lColIdx))
            End If
            lColIdx = CtlGridEdit1.CvtColNameToIdx("InPrePackageQty")
            If CtlGridEdit1.CvtColNameToIdx("InPrePackageQty") >= 0 Then
                oItem.InPrePackageQty = G_objService.SB_MyVal(SubGetXMLValueByIdx(oNode, lColIdx))
            End If
            lColIdx = CtlGridEdit1.CvtColNameToIdx("InPreItemCodeNo")
            If CtlGridEdit1.CvtColNameToIdx("InPreItemCodeNo") >= 0 Then
                oItem.InPreItemCodeNo = G_objService.SB_MyTrim(SubGetXMLValueByIdx(oNode, lColIdx))
            End If
            lColIdx = CtlGridEdit1.CvtColNameToIdx("InPreItemStyleNo")
            If CtlGridEdit1.CvtColNameToIdx("InPreItemStyleNo") >= 0 Then
                oItem.InPreItemStyleNo = G_objService.SB_MyTrim(SubGetXMLValueByIdx(oNode, lColIdx))
            End If
            lColIdx = CtlGridEdit1.CvtColNameToIdx("ProductionDate")
            If CtlGridEdit1.CvtColNameToIdx("ProductionDate") >= 0 Then
                ' Unlike the numeric cells, this one is converted through DB_MyDate.
                oItem.ProductionDate = G_objService.DB_MyDate(SubGetXMLValueByIdx(oNode, lColIdx))
            End If
            lColIdx = CtlGridEdit1.CvtColNameToIdx("InPrePCSPerPallet")
            If CtlGridEdit1.CvtColNameToIdx("InPrePCSPerPallet") >= 0 Then
                oItem.InPrePCSPerPallet = G_objService.SB_MyVal(SubGetXMLValueByIdx(oNode, lColIdx))
            End If
            lColIdx = CtlGridEdit1.CvtColNameToIdx("PackageName")
            If CtlGridEdit1.CvtColNameToIdx("PackageName") >= 0 Then
                oItem.PackageName = G_objService.SB_MyTrim(SubGetXMLValueByIdx(oNode, lColIdx))
            End If
            lColIdx = CtlGridEdit1.CvtColNameToIdx("InPreItemStatus")
            If CtlGridEdit1.CvtColNameToIdx("InPreItemStatus") >= 0 Then
                oItem.InPreItemStatus = G_objService.SB_MyVal(SubGetXMLValueByIdx(oNode, lColIdx))
            End If

            lColIdx = CtlGridEdit1.CvtColNameToIdx("PreItemLock")
            If CtlGridEdit1.CvtColNameToIdx("PreItemLock") >= 0 Then
                ' Numeric cells go through SB_MyVal and text cells through SB_MyTrim. Each is
                ' chosen per column by the type of the target property.
                oItem.PreItemLock = G_objService.SB_MyVal(SubGetXMLValueByIdx(oNode, lColIdx))
            End If
            lColIdx = CtlGridEdit1.CvtColNameToIdx("InPreItemMatch1No")
            If CtlGridEdit1.CvtColNameToIdx("InPreItemMatch1No") >= 0 Then
                oItem.InPreItemMatch1No = G_objService.SB_MyTrim(SubGetXMLValueByIdx(oNode, lColIdx))
            End If


            '----------------------------------------------------------------------------------------
            oArr.Add(oItem)
        Next
    End Sub

    ''' <summary>
    ''' Looks up the first child named "c_" plus the index, so lCol 3 reads c_3. A missing cell
    ''' returns an empty string rather than Nothing, which lets callers pass the result straight to
    ''' SB_MyVal or SB_MyTrim.
    ''' </summary>
    Public Function SubGetXMLValueByIdx(ByVal oNode As System.Xml.XmlNode, ByVal lCol As Integer) As String
        Dim strValue As String = ""
        Dim oNode1 As System.Xml.XmlNode
        oNode1 = oNode.SelectSingleNode("c_" & lCol)
        If oNode1 Is Nothing Then
        Else
            strValue = oNode1.InnerText
        End If


        Return strValue
    End Function

End Class
