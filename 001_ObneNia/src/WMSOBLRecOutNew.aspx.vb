' Creates an air-freight outbound order bill and its pre-outbound item lines from one web form. On
' the first request, Page_Load loads the bill named by MainKey into oOBL and ShowFrObj copies it
' into the controls; with no positive key it shows oOBL as it stands. On save, DoSave fills a new
' bill with defaults, then SaveToObj copies the controls over it, and the header is stored first.
' SaveEditGrid then turns the grid's XML into item objects. Items are linked to the new bill ID
' and stored when their quantity is positive, and the page then moves to WMSOBLRecOut.aspx with
' the new ID. A CopyFlag in ViewState forces the save to create a new bill even when a key was
' given.
Imports CalvoBex
Imports System.Xml
Imports WelraVio.CustomControls
Imports System
Imports System.Web
Imports WelraVio
Imports System.Data.SqlClient
Imports AWSvcMain
Imports Fennoza.AWWMSMain
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls


Partial Public Class WMSOBLRecOutNew
    Inherits SysPageBase
    ''' <summary>
    ''' Holds the whole bill and its sub-objects (Obj_OrderBill, Obj_Customer, Obj_Truck and so on),
    ''' which ShowFrObj reads and SaveToObj and DoSave write.
    ''' </summary>
    Public oOBL As New SvcCBWholeBill
    Public lOrderBillID As Integer
    ''' <summary>
    ''' Key of the bill being shown, kept as a string. It is compared and assigned as a number in
    ''' Page_Load and DoSave through VB's implicit conversion, so "-1" set in DoSave compares as -1.
    ''' </summary>
    Public lMainKey As String
    Public strDepartmentNo As String
    Public lOpType As Integer
    Public lOrderType As Integer

    Public Sub New()
        ' Page_Load has no Handles clause, so this AddHandler is what makes it run on every
        ' request.
        AddHandler Load, AddressOf Page_Load
    End Sub

    ''' <summary>
    ''' Binds the order to the service and takes MainKey from the request; the first request shows the
    ''' stored order or the blank new one.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The service is bound before LoadFromDB here and before SaveToDB in DoSave; both go
        ' through oOBL. Because the Load event runs before the button's click event, DoSave always
        ' sees the service and lMainKey set by this method on the same request.
        oOBL.SetService(G_objService)
        lMainKey = CStr(G_objService.SB_MyVal(Request("MainKey")))
        If Not IsPostBack Then
            ' A request with MainKey=125 gives "125", so bill 125 is loaded and shown; any key not
            ' above zero skips the load and shows oOBL without reading the database.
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
        ' Caption and tooltip are set on postbacks too, not only on the first request.
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
    End Sub

    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub
    Private Function DoSave() As Boolean
        ' CopyFlag lives in ViewState, so it survives postbacks of this page until DoSave resets
        ' it below.
        Dim lCopy As Integer = G_objService.SB_MyVal(Me.ViewState("CopyFlag"))
        Dim lRet As Integer
        Dim xOutArr As ArrayList
        Dim i As Integer
        Dim oItem As WMSOutPreItem

        ' In copy mode the key is forced to -1 and the flag cleared, so the posted form is saved
        ' as a new bill and the next save on the same page state is not treated as a copy again.
        If lCopy > 0 Then
            lMainKey = -1 : Me.ViewState("CopyFlag") = 0
        End If

        ' Only a new bill, or one being copied, goes through the save below; with a positive key
        ' this method writes nothing.
        If lMainKey > 0 Then
        Else
            ' Starts from an empty bill so nothing from an earlier load leaks into the new record
            ' before the defaults and form values are applied.
            oOBL.ClearData()

            With oOBL.Obj_OrderBill
                .AirSeaType = 1  '空运
                .ImExType = 0  '出库
                ' A request without WholePartType, or with 0, ends up as 1100.
                .WholePartType = G_objService.SB_MyVal(Me.Request("WholePartType"))
                If .WholePartType = 0 Then .WholePartType = 1100 '默认为整箱
                .SysInitTruckBill = True '系统自动生成拖车
                .SysInitTruckWithOBLID = True
                ' Derived from AirSeaType and ImExType, so those two must be assigned before this
                ' line.
                .SysFlowAtt = GetImExHead(.AirSeaType, .ImExType)
                .OBLInnerType = 250
                '以下二行设定为空运出口
                .AirSeaType = 1  '空运
                .ImExType = 0  '出库

                .MakingPersonNo = G_objService.LG_GetParaStr(101)
                .MakingDate = Now()
                .DepartmentNo = G_objService.LG_GetParaStr(100)

                '在这里生成流水号
                .OrderBillCode = G_objService.FL_GenerateFlowNo(1020, "")
                ' The generated code is also put into the textbox because SaveToObj copies
                ' txtOrderBillCode back into OrderBillCode; without this the posted textbox value
                ' would replace the new number.
                txtOrderBillCode.Value = .OrderBillCode
                .Voyage = ""
            End With

            ' Runs after the defaults, so form values win wherever both are set: ImExType,
            ' MakingDate and MakingPersonNo are replaced by the controls' values. DepartmentNo,
            ' AirSeaType and the other fields SaveToObj does not touch keep the defaults above.
            Call SaveToObj()

            ' The header is stored before any item so that Obj_OrderBill.OrderBillID holds the new
            ' ID when the items are linked below; a zero result is treated as failure.
            lRet = oOBL.SaveToDB()

            If lRet Then
                xOutArr = New ArrayList()
                ' Items are read from the grid only after a successful header save; on failure the
                ' grid is not processed at all.
                Call SaveEditGrid(xOutArr)
                For i = 0 To xOutArr.Count - 1
                    oItem = xOutArr.Item(i)
                    ' Only items whose status equals the default constant get the new bill ID;
                    ' other items keep whatever OrderBillID they already carry.
                    If oItem.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.conObjStatusDef Then
                        oItem.OrderBillID = oOBL.Obj_OrderBill.OrderBillID '关联ID
                    End If
                    ' The quantity comes from the grid's UnOutQty column; rows with zero or a
                    ' negative quantity are built but never stored.
                    If oItem.OutPreItemQty > 0 Then
                        oItem.SaveToDB()
                    End If
                Next
                '保存表体 
                Call PageAfterSaveInit("", "WMSOBLRecOut.aspx?MainKey=" & oOBL.Obj_OrderBill.OrderBillID, 2)
            Else
                ' On failure the page stays in place and shows the service's error text after the
                ' prefix.
                m_strErrorMsg = "Save Data Error!" & (oOBL.ErrorMessage)
            End If

        End If


    End Function
    ''' <summary>
    ''' Copies oOBL's sub-objects into the form controls. It shows the quantity and sub-quantity
    ''' totals, the department and the invoice head, but SaveToObj writes back only some of these,
    ''' so the rest are display-only on this page.
    ''' </summary>
    Private Sub ShowFrObj()

        With oOBL
            txtOrderBillCode.Value = .Obj_OrderBill.OrderBillCode
            txtDRCode.Value = .Obj_OrderBill.DRCode
            mtDepartmentNo.Value = .Obj_OrderBill.DepartmentNo

            txtMBLNote.Value = .Obj_OrderBill.MBLNote

            txtVessleCode.Value = .Obj_OrderBill.VessleCode
            '包装
            nmQuantityCount.Value = .Obj_Quantity.QuantityCount
            '程序以毛重为准
            nmWeightCount.Value = .Obj_Quantity.WeightCount

            nmVolumnCount.Value = .Obj_Quantity.VolumnCount
            nmSubQtyQuantityCount.Value = .Obj_SubQty.QuantityCount
            nmSubQtyWeightCount.Value = .Obj_SubQty.WeightCount
            nmSubQtyVolumnCount.Value = .Obj_SubQty.VolumnCount

            nmNewWtCount.Value = .Obj_Quantity.NewWtCount
            nmFeeWeightCount.Value = .Obj_Quantity.FeeWeightCount

            txtInvoHead.Value = .Obj_Customer.InvoHead
            dtMakingDate.Value = .Obj_OrderBill.MakingDate
            mtMakingPersonNo.Value = .Obj_OrderBill.MakingPersonNo
            mtCustomerNo.Value = .Obj_Customer.CustomerNo
            mtContactorNo.Value = .Obj_Customer.ContactorNo
            txtTel.Value = .Obj_Customer.Tel
            txtFax.Value = .Obj_Customer.Fax
            txtCustomerCode.Value = .Obj_Customer.CustomerCode
            txtShipper.Value = .Obj_Shipper.Shipper
            txtConsignee.Value = .Obj_Shipper.Consignee
            mtShipperNo.Value = .Obj_Shipper.ShipperNo
            mtConsigneeNo.Value = .Obj_Shipper.ConsigneeNo


            mtStockCompanyNo.Value = .Obj_Stock.StockCompanyNo
            dtStockDate.Value = .Obj_Stock.StockDate
            ctStkGetType.Value = .Obj_Stock.StkGetType
            dtStockCutDate.Value = .Obj_Stock.StockCutDate

            mtTo1.Value = .Obj_Air.To1
            ctFreightPayType.Value = .Obj_Air.FreightPayType

            ' The combo shown here is read back by SaveToObj, so on save its value replaces the
            ' ImExType default set in DoSave.
            ctImExType.Value = .Obj_OrderBill.ImExType
            '拖车

            ctTranSportType.Value = .Obj_Truck.TransportType
            mtTruckCompanyNo.Value = .Obj_Truck.TruckCompanyNo
            ctTranSportType.Value = .Obj_Truck.TransportType

            txtTruckCompanyEmail.Value = .Obj_Truck.TruckCompanyEmail
            txtTruckCompanyFax.Value = .Obj_Truck.TruckCompanyFax
            txtTruckCompanyTel.Value = .Obj_Truck.TruckCompanyTel
            txtTruckDriverName.Value = .Obj_Truck.TruckDriverName
            ctTruckCarType.Value = .Obj_Truck.TruckCarType
            txtTruckCode.Value = .Obj_Truck.TruckCode

            '港口/口岸/珠三角
            txtPreCarriage.Value = .Obj_Port.PreCarriage
            txtVessleName.Value = .Obj_OrderBill.VessleName
            dtShippingDate.Value = .Obj_OrderBill.ShippingDate
            mtPortRegionNo.Value = .Obj_Port.PortRegionNo

            '海运
            txtAllContainerChar.Value = .Obj_Sea.AllContainerChar
            '清关
            ctCustomDestType.Value = .Obj_Custom.CustomDestType
            dtOverPortDate.Value = .Obj_Custom.OverPortDate
            txtDocGetContactor.Value = .Obj_Custom.DocGetContactor


        End With

    End Sub
    ''' <summary>
    ''' Reverse of ShowFrObj: copies control values into oOBL before SaveToDB. Only the fields
    ''' assigned here reach the saved bill; anything ShowFrObj displays but this method skips keeps
    ''' the value already in oOBL.
    ''' </summary>
    Private Sub SaveToObj()

        With oOBL
            ' For a new bill DoSave has already put the generated code into this textbox, so the
            ' assignment keeps that code.
            .Obj_OrderBill.OrderBillCode = txtOrderBillCode.Value
            .Obj_OrderBill.DRCode = txtDRCode.Value

            .Obj_OrderBill.MBLNote = txtMBLNote.Value
            .Obj_OrderBill.ImExType = ctImExType.Value
            .Obj_OrderBill.VessleCode = txtVessleCode.Value

            .Obj_OrderBill.MakingDate = dtMakingDate.Value

            .Obj_OrderBill.MakingPersonNo = mtMakingPersonNo.Value
            .Obj_OrderBill.MakingPersonNo = mtMakingPersonNo.Value

            .Obj_Customer.CustomerNo = mtCustomerNo.Value
            .Obj_Customer.ContactorNo = mtContactorNo.Value

            .Obj_Customer.Tel = txtTel.Value
            .Obj_Customer.Fax = txtFax.Value

            .Obj_Customer.CustomerCode = txtCustomerCode.Value
            .Obj_Customer.InvoHead = txtInvoHead.Value

            .Obj_Shipper.Shipper = txtShipper.Value
            .Obj_Shipper.Consignee = txtConsignee.Value
            .Obj_Shipper.ShipperNo = mtShipperNo.Value
            .Obj_Shipper.ConsigneeNo = mtConsigneeNo.Value


            .Obj_Shipper.Shipper = txtShipper.Value
            .Obj_Shipper.Consignee = txtConsignee.Value
            .Obj_Shipper.ShipperNo = mtShipperNo.Value
            .Obj_Shipper.ConsigneeNo = mtConsigneeNo.Value


            .Obj_Air.To1 = mtTo1.Value
            .Obj_Air.FreightPayType = ctFreightPayType.Value

            .Obj_Stock.StockCompanyNo = mtStockCompanyNo.Value
            .Obj_Stock.StkGetType = ctStkGetType.Value
            .Obj_Stock.StockDate = dtStockDate.Value
            .Obj_Stock.StockCutDate = dtStockCutDate.Value
            .Obj_Stock.StkGetType = ctStkGetType.Value
            .Obj_Stock.StockDate = dtStockDate.Value
            .Obj_Stock.StockCutDate = dtStockCutDate.Value

            '拖车

            .Obj_Truck.TransportType = ctTranSportType.Value
            .Obj_Truck.TruckCompanyNo = mtTruckCompanyNo.Value
            .Obj_Truck.TruckCompanyEmail = txtTruckCompanyEmail.Value
            .Obj_Truck.TruckCompanyFax = txtTruckCompanyFax.Value
            .Obj_Truck.TruckCompanyTel = txtTruckCompanyTel.Value
            .Obj_Truck.TruckDriverName = txtTruckDriverName.Value

            .Obj_Truck.TruckCarType = ctTruckCarType.Value
            .Obj_Truck.TruckCode = txtTruckCode.Value

            '港口/口岸/珠三角

            .Obj_Port.PreCarriage = txtPreCarriage.Value
            .Obj_OrderBill.VessleName = txtVessleName.Value
            .Obj_OrderBill.ShippingDate = dtShippingDate.Value
            .Obj_Port.PortRegionNo = mtPortRegionNo.Value
            '海运
            .Obj_Sea.AllContainerChar = txtAllContainerChar.Value
            '清关
            .Obj_Custom.CustomDestType = ctCustomDestType.Value
            .Obj_Custom.OverPortDate = dtOverPortDate.Value
            .Obj_Custom.DocGetContactor = txtDocGetContactor.Value

            ' These are the only two Obj_Quantity values taken from the form; the other quantity
            ' and sub-quantity totals come from whatever oOBL already holds.
            .Obj_Quantity.NewWtCount = nmNewWtCount.Value
            .Obj_Quantity.FeeWeightCount = nmFeeWeightCount.Value

        End With

    End Sub
    ''' <summary>
    ''' Builds one item object per grid row and appends it to oArr without saving it; DoSave decides
    ''' which items to link and store. Each property is set only when the grid has a column of that
    ''' name, so a column absent from the grid leaves the item's loaded or default value in place.
    ''' </summary>
    Private Sub SaveEditGrid(ByVal oArr As ArrayList)
        Dim xmlDoc As XmlDocument
        Dim rowList As XmlNodeList
        Dim rowElem As XmlElement
        Dim rowNode As XmlNode
        Dim i As Integer
        Dim lCol As Integer = -1
        Dim lID As Integer
        Dim oItemV As WMSOutPreItem

        ' Writes the raw grid XML to the debug log before parsing, so a row that fails to map can
        ' be compared with what was posted.
        G_objService.Sys_WriteDebug("EditGrid_Data", CtlGridEdit1.FormXML)
        xmlDoc = New XmlDocument
        ' With no resolver, the parser does not fetch external resources that the posted XML may
        ' reference.
        xmlDoc.XmlResolver = Nothing
        Call xmlDoc.LoadXml(CtlGridEdit1.FormXML)
        rowElem = xmlDoc.DocumentElement
        ' Only direct "row" children of the root element are read, and each one becomes one item.
        rowList = rowElem.SelectNodes("row")
        For i = 0 To rowList.Count - 1
            rowNode = rowList.Item(i)
            oItemV = New WMSOutPreItem
            oItemV.SetService(G_objService)
            ' Cell 0 holds the row's item ID. A positive ID loads the stored item and the grid
            ' values below overlay it; otherwise the item starts empty.
            lID = G_objService.SB_MyVal(SubGetXMLValueByIdx(rowNode, 0))
            If lID > 0 Then oItemV.LoadFromDB(lID)

            ' A negative index means the grid has no such column, and the property is then left
            ' unchanged.
            lCol = CtlGridEdit1.CvtColNameToIdx("OutPreItemCargoNo")
            If lCol >= 0 Then oItemV.OutPreItemCargoNo = G_objService.SB_GetNo(SubGetXMLValueByIdx(rowNode, lCol))

            lCol = CtlGridEdit1.CvtColNameToIdx("OutPreItemCargoName")
            If lCol >= 0 Then oItemV.OutPreItemCargoName = SubGetXMLValueByIdx(rowNode, lCol)
            lCol = CtlGridEdit1.CvtColNameToIdx("OutPreItemCode")
            If lCol >= 0 Then oItemV.OutPreItemCode = SubGetXMLValueByIdx(rowNode, lCol)

            lCol = CtlGridEdit1.CvtColNameToIdx("UnOutQty")
            If lCol >= 0 Then oItemV.OutPreItemQty = G_objService.SB_MyVal(SubGetXMLValueByIdx(rowNode, lCol))
            ' For rows without a stored ID, defaults are filled in after cargo number, name, code
            ' and quantity are already set, so those values are in place when it runs. Grid values
            ' assigned after this call replace anything it sets for the same properties.
            If lID < 1 Then
                oItemV.MakeDefFromMaterial()
            End If
            lCol = CtlGridEdit1.CvtColNameToIdx("OutPreItemColor")
            If lCol >= 0 Then oItemV.OutPreItemColor = SubGetXMLValueByIdx(rowNode, lCol)

            lCol = CtlGridEdit1.CvtColNameToIdx("OutPreItemCargoModel")
            If lCol >= 0 Then oItemV.OutPreItemCargoModel = SubGetXMLValueByIdx(rowNode, lCol)

            lCol = CtlGridEdit1.CvtColNameToIdx("OutPreItemPri")
            If lCol >= 0 Then oItemV.OutPreItemPri = G_objService.SB_MyVal(SubGetXMLValueByIdx(rowNode, lCol))

            lCol = CtlGridEdit1.CvtColNameToIdx("OutPreItemAmount")
            If lCol >= 0 Then oItemV.OutPreItemAmount = G_objService.SB_MyVal(SubGetXMLValueByIdx(rowNode, lCol))

            lCol = CtlGridEdit1.CvtColNameToIdx("OutPreItemNote")
            If lCol >= 0 Then oItemV.OutPreItemNote = SubGetXMLValueByIdx(rowNode, lCol)


            lCol = CtlGridEdit1.CvtColNameToIdx("OutPreItemLength")
            If lCol >= 0 Then oItemV.OutPreItemLength = G_objService.SB_MyVal(SubGetXMLValueByIdx(rowNode, lCol))

            lCol = CtlGridEdit1.CvtColNameToIdx("OutPreItemWidth")
            If lCol >= 0 Then oItemV.OutPreItemWidth = G_objService.SB_MyVal(SubGetXMLValueByIdx(rowNode, lCol))

            lCol = CtlGridEdit1.CvtColNameToIdx("OutPreItemHeight")
            If lCol >= 0 Then oItemV.OutPreItemHeight = G_objService.SB_MyVal(SubGetXMLValueByIdx(rowNode, lCol))
            lCol = CtlGridEdit1.CvtColNameToIdx("OutPreItemVolumn")
            If lCol >= 0 Then oItemV.OutPreItemVolumn = G_objService.SB_MyVal(SubGetXMLValueByIdx(rowNode, lCol))
            lCol = CtlGridEdit1.CvtColNameToIdx("OutPreItemWeight")
            If lCol >= 0 Then oItemV.OutPreItemWeight = G_objService.SB_MyVal(SubGetXMLValueByIdx(rowNode, lCol))
            lCol = CtlGridEdit1.CvtColNameToIdx("OutPreItemTolWt")
            If lCol >= 0 Then oItemV.OutPreItemTolWt = G_objService.SB_MyVal(SubGetXMLValueByIdx(rowNode, lCol))
            lCol = CtlGridEdit1.CvtColNameToIdx("OutPreItemTolVol")
            If lCol >= 0 Then oItemV.OutPreItemTolVol = G_objService.SB_MyVal(SubGetXMLValueByIdx(rowNode, lCol))


            lCol = CtlGridEdit1.CvtColNameToIdx("OutPrePackageQty")
            If lCol >= 0 Then oItemV.OutPrePackageQty = G_objService.SB_MyVal(SubGetXMLValueByIdx(rowNode, lCol))
            lCol = CtlGridEdit1.CvtColNameToIdx("OutPreQtyPerPackage")
            If lCol >= 0 Then oItemV.OutPreQtyPerPackage = G_objService.SB_MyVal(SubGetXMLValueByIdx(rowNode, lCol))
            lCol = CtlGridEdit1.CvtColNameToIdx("OutPreItemNetWt")
            If lCol >= 0 Then oItemV.OutPreItemNetWt = G_objService.SB_MyVal(SubGetXMLValueByIdx(rowNode, lCol))

            lCol = CtlGridEdit1.CvtColNameToIdx("OutPreItemHSCode")
            If lCol >= 0 Then oItemV.OutPreItemHSCode = SubGetXMLValueByIdx(rowNode, lCol)
            lCol = CtlGridEdit1.CvtColNameToIdx("OutPreItemCodeNo")
            If lCol >= 0 Then oItemV.OutPreItemCodeNo = SubGetXMLValueByIdx(rowNode, lCol)
            lCol = CtlGridEdit1.CvtColNameToIdx("OutPreItemStyleNo")
            If lCol >= 0 Then oItemV.OutPreItemStyleNo = SubGetXMLValueByIdx(rowNode, lCol)

            lCol = CtlGridEdit1.CvtColNameToIdx("PackageName")
            If lCol >= 0 Then oItemV.PackageName = SubGetXMLValueByIdx(rowNode, lCol)


            lCol = CtlGridEdit1.CvtColNameToIdx("OutPreItemDesc")
            If lCol >= 0 Then oItemV.OutPreItemDesc = SubGetXMLValueByIdx(rowNode, lCol)
            lCol = CtlGridEdit1.CvtColNameToIdx("OutPreItemMatch1No")
            If lCol >= 0 Then oItemV.OutPreItemMatch1No = SubGetXMLValueByIdx(rowNode, lCol)
            lCol = CtlGridEdit1.CvtColNameToIdx("OutPreItemMatch2No")
            If lCol >= 0 Then oItemV.OutPreItemMatch2No = SubGetXMLValueByIdx(rowNode, lCol)
            lCol = CtlGridEdit1.CvtColNameToIdx("OutPreItemMatch3No")
            If lCol >= 0 Then oItemV.OutPreItemMatch3No = SubGetXMLValueByIdx(rowNode, lCol)
            lCol = CtlGridEdit1.CvtColNameToIdx("OutPreItemMatch4No")
            If lCol >= 0 Then oItemV.OutPreItemMatch4No = SubGetXMLValueByIdx(rowNode, lCol)
            lCol = CtlGridEdit1.CvtColNameToIdx("OutPreItemMatch5No")
            If lCol >= 0 Then oItemV.OutPreItemMatch5No = SubGetXMLValueByIdx(rowNode, lCol)
            ' Every row is added, including zero-quantity rows, which DoSave later skips when
            ' saving.
            oArr.Add(oItemV)

        Next
    End Sub

    ''' <summary>
    ''' Reads one cell of a grid row: cells are child elements named "c_" plus the column index, so
    ''' column 3 is read from "c_3". A missing cell gives an empty string, which callers pass on to
    ''' SB_MyVal or assign as text.
    ''' </summary>
    Function SubGetXMLValueByIdx(ByVal oNode As XmlNode, ByVal lCol As Integer) As String
        Dim rowNode As XmlNode

        rowNode = oNode.SelectSingleNode("c_" & lCol)
        If Not rowNode Is Nothing Then
            Return (rowNode.InnerText)
        End If
        Return ("")
    End Function


End Class
