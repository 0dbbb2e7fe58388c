Imports System.Web.UI.WebControls

''' <summary>
''' Turns a stored inbound notice into a new receipt in two requests. On the first GET it loads the
''' notice named by the InPreMainID query value, copies its header fields into the form, keeps its
''' order bill ID in ViewState and points the item grid at the notice's lines. Every request,
''' postbacks included, then sets the save button captions, the grid's client-side column scripts
''' and the selector parameters. On save, DoSave builds a WMSInMain from the form, checks the stored
''' notice lines, saves the receipt and links the notice to it. SaveEditGrid then turns each
''' qualifying grid row into a WMSInItem and links the matching notice line. Both steps depend on
''' InPreMainID still being in the request on postback.
''' </summary>
Public Class WMSInMainRecNew
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Created fresh with each page instance, so it holds nothing between requests. Page_Load
    ''' attaches the service on every request, and DoSave loads the notice into this same field
    ''' again.
    ''' </summary>
    Public oInPreMain As New Fennoza.AWWMSMain.WMSInPreMain
    Public lOrderBillID As Integer
    Sub New()

    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(sender As Object, e As EventArgs) Handles MyBase.Init
        'CODEGEN: 该方法调用是 Web 窗体设计器所必需的
        '不要使用代码编辑器修改它。
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Runs on every request. Only the first, non-postback request fills the form. The rest of the
    ''' method runs on postbacks too, so the captions and grid scripts are set again each time.
    ''' </summary>
    Private Sub Page_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load, Me.Load
        oInPreMain.SetService(G_objService)
        If Not IsPostBack Then
            Dim lInPreMainID As Integer

            ' The ID comes from the request. Only a positive value loads anything, and a notice
            ' that fails to load also leaves the form empty.
            lInPreMainID = CInt(G_objService.SB_MyVal(Request("InPreMainID")))
            If lInPreMainID > 0 Then
                If oInPreMain.LoadFromDB(lInPreMainID) Then
                    oInPreMain.SetService(G_objService)
                    ' The order bill ID travels to the save postback in ViewState, where DoSave
                    ' reads it with CInt. If this branch never ran, the entry is Nothing, and CInt
                    ' turns that into 0.
                    ViewState("OBLID") = oInPreMain.OrderBillID
                    ' The receipt date and making date start at the server's current time rather
                    ' than any date on the notice.
                    dtInMainDate.Value = Now()
                    ' The numeric controls take Double values. DoSave converts them back with CDec
                    ' before putting them on the receipt.
                    nmInMainQty.Value = Convert.ToDouble(oInPreMain.InPreMainQty)
                    nmInMainPkgQty.Value = Convert.ToDouble(oInPreMain.InPreMainPkgQty)
                    nmInMainVol.Value = Convert.ToDouble(oInPreMain.InPreMainVol)
                    nmInMainWT.Value = Convert.ToDouble(oInPreMain.InPreMainWT)
                    txtInMainNote.Value = oInPreMain.InPreMainNote
                    dtMakingDate.Value = Now()
                    ' The making person and the receiving person both start with the same value,
                    ' parameter 101 from LG_GetParaStr.
                    mtMakingPersonNo.Value = G_objService.LG_GetParaStr(101)
                    mtInPersonNo.Value = G_objService.LG_GetParaStr(101)
                    mtDepartmentNo.Value = oInPreMain.DepartmentNo
                    mtWareHouseNo.Value = oInPreMain.WareHouseNo
                    mtVenderNo.Value = oInPreMain.PreVenderNo
                    mtInCustomerNo.Value = oInPreMain.InPreCustomerNo
                    ctInMainType.Value = oInPreMain.InPreMainType
                    txtInMainCode.Value = oInPreMain.InPreMainCode
                    mtVenderContactor.Value = oInPreMain.VenderContactor
                    txtVenderTel.Value = oInPreMain.VenderTel
                    txtVenderFax.Value = oInPreMain.VenderFax
                    txtVenderEmail.Value = oInPreMain.VenderEmail
                    mtCustomerContactor.Value = oInPreMain.CustomerContactor
                    txtCustomerTel.Value = oInPreMain.CustomerTel
                    txtCustomerFax.Value = oInPreMain.CustomerFax
                    txtCustomerEmail.Value = oInPreMain.CustomerEmail
                    mtBuyAgentNo.Value = oInPreMain.BuyAgentNo
                    mtBuyAgentContactor.Value = oInPreMain.BuyAgentContactor
                    txtBuyAgentTel.Value = oInPreMain.BuyAgentTel
                    txtBuyAgentFax.Value = oInPreMain.BuyAgentFax
                    txtBuyAgentEmail.Value = oInPreMain.BuyAgentEmail
                    ' The notice's contract code goes into the receipt's PO code field.
                    ' txtInContractCode is not filled from the notice.
                    txtInMainPOCode.Value = oInPreMain.InPreContractCode
                    txtVenderName.Value = oInPreMain.PreVenderName
                    txtVenderContactorName.Value = oInPreMain.VenderContactorName
                    txtBuyAgentName.Value = oInPreMain.BuyAgentName
                    txtBuyAgentContactorName.Value = oInPreMain.BuyAgentContactorName
                    txtTruckCompanyName.Value = oInPreMain.TruckCompanyName
                    txtCustomerCode.Value = oInPreMain.CustomerCode
                    txtTransportCode.Value = oInPreMain.TransportCode
                    txtInMainOrder.Value = oInPreMain.InPreMainOrder
                    txtInBarCode.Value = oInPreMain.InPreBarCode
                    mtInFeeGrpNo.Value = oInPreMain.InFeeGrpNo
                    ' Called last, after the header controls are filled. It binds the grid to this
                    ' notice's item lines.
                    ShowData(lInPreMainID)
                End If
            End If
        End If
        ' Both captions are looked up by numeric caption ID on every request.
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
        ' The cargo-number column gets an attribute script text for the MTMaterialNo selector. The
        ' %ROW% marker stays in the text as a literal.
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("InPreItemCargoNo")) = "MTMaterialNo',0,'%ROW%"
        Dim strAttScript As String = ""
        ' Builds a single onkeyup handler that passes the row marker and then thirteen column
        ' indexes, each resolved by name from the grid. For example, if Length, Width and Height
        ' sit at columns 3, 4 and 5, the text begins "onkeyup|OnGridTotalQty(%ROW%,3,4,5,". The
        ' order of these arguments must match the order of the client function's parameters.
        strAttScript = "onkeyup|OnGridTotalQty(%ROW%," & CtlGridEdit1.CvtColNameToIdx("InPreItemLength") & "," & CtlGridEdit1.CvtColNameToIdx("InPreItemWidth") & "," & CtlGridEdit1.CvtColNameToIdx("InPreItemHeight") & "," & CtlGridEdit1.CvtColNameToIdx("InPrePackageQty") & "," & CtlGridEdit1.CvtColNameToIdx("InPreItemNetWt") & "," & CtlGridEdit1.CvtColNameToIdx("InPreItemVolumn") & "," & CtlGridEdit1.CvtColNameToIdx("InPreItemPri") & "," & CtlGridEdit1.CvtColNameToIdx("InPreItemAmount") & "," & CtlGridEdit1.CvtColNameToIdx("InPreItemWeight") & "," & CtlGridEdit1.CvtColNameToIdx("InPreItemTolWt") & "," & CtlGridEdit1.CvtColNameToIdx("InPreItemTolVol") & "," & CtlGridEdit1.CvtColNameToIdx("InPreQtyPerPackage") & "," & CtlGridEdit1.CvtColNameToIdx("InPreItemQty") & ")"
        ' The same handler is attached to eleven editable columns, so a key press in any of them
        ' calls OnGridTotalQty with the full set of column positions.
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("InPrePackageQty")) = strAttScript
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("InPreItemPri")) = strAttScript
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("InPreItemTolWt")) = strAttScript
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("InPreItemTolVol")) = strAttScript
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("InPreItemVolumn")) = strAttScript
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("InPreItemWeight")) = strAttScript
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("InPreQtyPerPackage")) = strAttScript
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("InPreItemQty")) = strAttScript
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("InPreItemLength")) = strAttScript
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("InPreItemWidth")) = strAttScript
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("InPreItemHeight")) = strAttScript

        ' Each selector control receives the name of its own field as its selection parameter.
        mtInCustomerNo.SelPara = "InCustomerNo"
        mtCustomerContactor.SelPara = "CustomerContactor"
        mtVenderNo.SelPara = "VenderNo"
        mtBuyAgentNo.SelPara = "BuyAgentNo"
        ' Sets the base-class m_lInputChkIdx field before PrvCheck runs.
        m_lInputChkIdx = 45020
        PrvCheck()
    End Sub

    ''' <summary>
    ''' The result of DoSave is ignored. Any outcome is reported through m_strErrorMsg and
    ''' PageAfterSaveInit instead.
    ''' </summary>
    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub
    ''' <summary>
    ''' Returns False with m_strErrorMsg set when the notice has no stored lines or one of its lines
    ''' has a blank cargo number. In that case nothing is written.
    ''' </summary>
    Private Function DoSave() As Boolean
        Dim lInPreMainID As Integer
        ' The ID is read again from the request, not from ViewState, so the postback URL must
        ' still carry InPreMainID. If it is zero or less, nothing is saved and no message is set.
        lInPreMainID = CInt(G_objService.SB_MyVal(Request("InPreMainID")))
        If lInPreMainID > 0 Then
            Dim oInMain As New Fennoza.AWWMSMain.WMSInMain
            oInMain.SetService(G_objService)

            ' Reads the order bill ID kept in ViewState by the first load. If that load never
            ' happened, the value is 0.
            oInMain.OrderBillID = CInt(ViewState("OBLID"))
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
            ' The CDec conversions here turn the Double values from the numeric controls into the
            ' receipt's Decimal fields.
            oInMain.InMainFeeWT = CDec(nmInMainFeeWT.Value)
            oInMain.InFeeGrpNo = mtInFeeGrpNo.Value
            oInMain.FeeStartDate = dtFeeStartDate.Value
            oInMain.InCostGrpNo = mtInCostGrpNo.Value
            oInMain.WMSInnerType = ctWMSInnerType.Value
            oInMain.InFeePayType = ctInFeePayType.Value
            oInMain.InMainCode = txtInMainCode.Value
            oInMain.InMainType = ctInMainType.Value
            oInMain.InMainDate = dtInMainDate.Value
            oInMain.InMainTime = txtInMainTime.Value
            oInMain.InMainQty = CDec(nmInMainQty.Value)
            oInMain.InMainNote = txtInMainNote.Value
            oInMain.MakingDate = dtMakingDate.Value
            oInMain.MakingPersonNo = mtMakingPersonNo.Value
            oInMain.InPersonNo = mtInPersonNo.Value
            oInMain.DepartmentNo = mtDepartmentNo.Value
            oInMain.InMainFlowNo = txtInMainFlowNo.Value
            oInMain.WareHouseNo = mtWareHouseNo.Value
            oInMain.VenderNo = mtVenderNo.Value
            oInMain.InCustomerNo = mtInCustomerNo.Value
            oInMain.InMainPkgQty = CDec(nmInMainPkgQty.Value)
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
            oInMain.InMainOutQty = CDec(nmInMainOutQty.Value)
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

            ' The invoice code is first taken from the textbox. If the notice loads, the notice's
            ' invoice code replaces it.
            oInMain.InvoiceCode = txtInvoiceCode.Value
            oInPreMain.SetService(G_objService)
            If oInPreMain.LoadFromDB(lInPreMainID) Then
                oInMain.InvoiceCode = oInPreMain.InvoiceCode
            End If
            Dim strSQL As String
            ' The check runs against the notice lines stored in the database, not against the grid
            ' rows. Edits made in the grid do not affect it.
            strSQL = "SELECT InPreItemID,InPreItemCargoNo FROM WMSInPreItem WHERE InPreMainID=" & lInPreMainID
            Dim objRec As ADODB.Recordset
            Dim strInItemCargoNo As String


            objRec = G_objService.DB_ExecSelectSQL(strSQL, False)
            ' A notice with no item lines stops the save. The message comes from caption 51301201.
            If objRec.EOF Then
                m_strErrorMsg = G_objService.DB_GetFieldCaption(51301201)
                Return False
            End If
            Do While Not objRec.EOF
                ' The check stops at the first line whose trimmed cargo number is empty and
                ' reports caption 51301202. Lines after it are not examined.
                strInItemCargoNo = G_objService.SB_MyTrim(objRec.Fields("InPreItemCargoNo").Value)

                If strInItemCargoNo = "" Then
                    m_strErrorMsg = G_objService.DB_GetFieldCaption(51301202)
                    Return False
                End If
                objRec.MoveNext()
            Loop
            ' Overwrites the WMSInnerType value copied from ctWMSInnerType earlier, so the
            ' control's value is never saved.
            oInMain.WMSInnerType = 10
            ' The save receives the notice ID. InMainID is read from oInMain right after this call
            ' to link the notice, to key the items, to run the procedure and to build the
            ' redirect.
            If oInMain.SaveToDB(lInPreMainID) Then
                ' A second WMSInPreMain instance reloads the notice and stores the new receipt ID
                ' on it. That write-back happens only if the reload succeeds.
                Dim oPreInMain As New Fennoza.AWWMSMain.WMSInPreMain
                oPreInMain.SetService(G_objService)
                If oPreInMain.LoadFromDB(lInPreMainID) Then
                    oPreInMain.InMainID = oInMain.InMainID
                    oPreInMain.SaveToDB()
                End If

                ' Items are saved after the receipt header because every item needs the new
                ' InMainID.
                SaveEditGrid(oInMain.InMainID)

                ' Runs the stored procedure AW_WMSInMain with the arguments 1 and the new receipt
                ' ID, through the select helper.
                G_objService.DB_ExecSelectSQL("exec AW_WMSInMain 1," & oInMain.InMainID, False)
                ' Keeps the new receipt ID in the base-class key field. The message below reports
                ' that the order was turned into a receipt.
                m_lKeyID = oInMain.InMainID
                m_strErrorMsg = "订单转入库成功！"
                ' Hands over to the base class with the receipt page for the new record,
                ' WMSInMainRec.aspx?MainKey=<InMainID>, and mode 2.
                PageAfterSaveInit("", "WMSInMainRec.aspx?MainKey=" & oInMain.InMainID.ToString(), 2)
            End If

        End If
    End Function
    Private Sub SaveToObj()

    End Sub
    ''' <summary>
    ''' Uses one WMSInItem object for every row and clears it with ClearData(False) at the start of
    ''' each row. Each grid column is optional: CvtColNameToIdx gives its index, and a negative
    ''' index skips that field.
    ''' </summary>
    Private Sub SaveEditGrid(ByVal lInMainID As Integer)
        Dim oItem As New Fennoza.AWWMSMain.WMSInItem
        Dim i As Integer
        Dim lItemCargoType As Integer
        Dim lItemID As Integer
        oItem.SetService(G_objService)
        For i = 0 To CtlGridEdit1.Rows - 1
            oItem.ClearData(False)
            lItemCargoType = 0
            oItem.InMainID = lInMainID

            If CtlGridEdit1.CvtColNameToIdx("InPreItemCargoModel") >= 0 Then
                oItem.InItemCargoModel = CStr(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreItemCargoModel")))
            End If
            If CtlGridEdit1.CvtColNameToIdx("InPreItemCargoNo") >= 0 Then
                oItem.InItemCargoNo = CStr(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreItemCargoNo")))

                Dim objRec As ADODB.Recordset

                ' Looks up the material by the row's cargo number, doubling any single quotes
                ' inside the literal. When a match is found, it fills the item name and reads
                ' CustomType into lItemCargoType.
                objRec = G_objService.DB_ExecSelectSQL("SELECT * FROM MTMaterial where MaterialNo='" & Replace(CStr(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreItemCargoNo"))), "'", "''") & "' ", False)
                If Not objRec.EOF Then
                    oItem.InItemCargoName = G_objService.SB_MyTrim(objRec.Fields("MaterialNameC").Value)
                    lItemCargoType = CInt(G_objService.SB_MyVal(objRec.Fields("CustomType").Value))
                End If
            End If

            If CtlGridEdit1.CvtColNameToIdx("InPreItemQty") >= 0 Then
                oItem.InItemQty = CDec(G_objService.SB_MyVal(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreItemQty"))))
                ' The source quantity starts equal to the received quantity.
                oItem.InFromItemQty = oItem.InItemQty
                ' A non-zero CustomType on the material also copies the grid quantity into
                ' InItemQtyCus1.
                If lItemCargoType <> 0 Then
                    oItem.InItemQtyCus1 = CDec(G_objService.SB_MyVal(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreItemQty"))))
                End If
            End If
            If CtlGridEdit1.CvtColNameToIdx("InPreItemPri") >= 0 Then
                oItem.InItemPri = CDec(G_objService.SB_MyVal(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreItemPri"))))
            End If
            If CtlGridEdit1.CvtColNameToIdx("InPreItemAmount") >= 0 Then
                oItem.InItemAmount = CDec(G_objService.SB_MyVal(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreItemAmount"))))
            End If
            If CtlGridEdit1.CvtColNameToIdx("InPreItemDesc") >= 0 Then
                oItem.InItemDesc = CStr(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreItemDesc")))
            End If
            If CtlGridEdit1.CvtColNameToIdx("InPreItemLength") >= 0 Then
                oItem.InItemLength = CDec(G_objService.SB_MyVal(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreItemLength"))))
            End If
            If CtlGridEdit1.CvtColNameToIdx("InPreItemWidth") >= 0 Then
                oItem.InItemWidth = CDec(G_objService.SB_MyVal(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreItemWidth"))))
            End If
            If CtlGridEdit1.CvtColNameToIdx("InPreItemHeight") >= 0 Then
                oItem.InItemHeight = CDec(G_objService.SB_MyVal(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreItemHeight"))))
            End If
            If CtlGridEdit1.CvtColNameToIdx("InPreItemVolumn") >= 0 Then
                oItem.InItemVolumn = CDec(G_objService.SB_MyVal(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreItemVolumn"))))
            End If
            If CtlGridEdit1.CvtColNameToIdx("LocationNote") >= 0 Then
                ' The free-text LocationNote column becomes the item's location after trimming.
                oItem.InItemLocation = G_objService.SB_MyTrim(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("LocationNote")))
            End If
            If CtlGridEdit1.CvtColNameToIdx("InPreItemNetWt") >= 0 Then
                oItem.InItemNetWt = CDec(G_objService.SB_MyVal(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreItemNetWt"))))
            End If
            If CtlGridEdit1.CvtColNameToIdx("InPreItemNote") >= 0 Then
                oItem.InItemNote = G_objService.SB_MyTrim(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreItemNote")))
            End If
            If CtlGridEdit1.CvtColNameToIdx("InPreItemType") >= 0 Then
                oItem.InItemType = CInt(G_objService.SB_MyVal(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreItemType"))))
            End If
            If CtlGridEdit1.CvtColNameToIdx("InPreItemWeight") >= 0 Then
                oItem.InItemWeight = CDec(G_objService.SB_MyVal(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreItemWeight"))))
            End If
            If CtlGridEdit1.CvtColNameToIdx("InPreItemTolWt") >= 0 Then
                oItem.InItemTolWt = CDec(G_objService.SB_MyVal(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreItemTolWt"))))
            End If
            If CtlGridEdit1.CvtColNameToIdx("InPreItemTolVol") >= 0 Then
                oItem.InItemTolVol = CDec(G_objService.SB_MyVal(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreItemTolVol"))))
            End If
            If CtlGridEdit1.CvtColNameToIdx("InPrePackageID") >= 0 Then
                oItem.InPackageID = CInt(G_objService.SB_MyVal(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPrePackageID"))))
            End If
            If CtlGridEdit1.CvtColNameToIdx("InPrePackageQty") >= 0 Then
                oItem.InPackageQty = CDec(G_objService.SB_MyVal(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPrePackageQty"))))
            End If
            If CtlGridEdit1.CvtColNameToIdx("InPreQtyPerPackage") >= 0 Then
                oItem.InQtyPerPackage = CDec(G_objService.SB_MyVal(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreQtyPerPackage"))))
            End If
            If CtlGridEdit1.CvtColNameToIdx("InPreItemColor") >= 0 Then
                oItem.InItemColor = G_objService.SB_MyTrim(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreItemColor")))
            End If
            If CtlGridEdit1.CvtColNameToIdx("InPreItemCode") >= 0 Then
                oItem.InItemCode = G_objService.SB_MyTrim(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreItemCode")))
            End If
            If CtlGridEdit1.CvtColNameToIdx("InPreItemCodeNo") >= 0 Then
                oItem.InItemCodeNo = G_objService.SB_MyTrim(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreItemCodeNo")))
            End If
            If CtlGridEdit1.CvtColNameToIdx("InPreItemStyleNo") >= 0 Then
                oItem.InItemStyleNo = G_objService.SB_MyTrim(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreItemStyleNo")))
            End If
            If CtlGridEdit1.CvtColNameToIdx("ProductionDate") >= 0 Then
                ' DB_MyDate converts the grid's production date cell before it is stored on the
                ' item.
                oItem.ProductionDate = G_objService.DB_MyDate(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("ProductionDate")))
            End If
            If CtlGridEdit1.CvtColNameToIdx("InPrePCSPerPallet") >= 0 Then
                oItem.InItemPCSPerPallet = CDec(G_objService.SB_MyVal(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPrePCSPerPallet"))))
            End If

            If CtlGridEdit1.CvtColNameToIdx("PackageName") >= 0 Then
                oItem.PackageName = G_objService.SB_MyTrim(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("PackageName")))
            End If

            If CtlGridEdit1.CvtColNameToIdx("InPreItemStatus") >= 0 Then
                oItem.InItemStatus = CInt(G_objService.SB_MyVal(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreItemStatus"))))
            End If
            If CtlGridEdit1.CvtColNameToIdx("PreItemLock") >= 0 Then
                oItem.ItemLock = CInt(G_objService.SB_MyVal(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("PreItemLock"))))
            End If
            If CtlGridEdit1.CvtColNameToIdx("InPreItemMatch1No") >= 0 Then
                oItem.InItemMatch1No = G_objService.SB_MyTrim(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreItemMatch1No")))
            End If
            If CtlGridEdit1.CvtColNameToIdx("InPreItemMatch2No") >= 0 Then
                oItem.InItemMatch2No = G_objService.SB_MyTrim(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreItemMatch2No")))
            End If
            If CtlGridEdit1.CvtColNameToIdx("InPreItemMatch3No") >= 0 Then
                oItem.InItemMatch3No = G_objService.SB_MyTrim(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreItemMatch3No")))
            End If
            If CtlGridEdit1.CvtColNameToIdx("InPreItemMatch4No") >= 0 Then
                oItem.InItemMatch4No = G_objService.SB_MyTrim(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreItemMatch4No")))
            End If
            If CtlGridEdit1.CvtColNameToIdx("InPreItemMatch5No") >= 0 Then
                oItem.InItemMatch5No = G_objService.SB_MyTrim(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreItemMatch5No")))
            End If

            ' Only rows with a positive quantity and a non-empty cargo number are saved. The blank
            ' rows added through NewRowCount therefore create nothing.
            If oItem.InItemQty > 0 And oItem.InItemCargoNo.Length > 0 Then
                If oItem.SaveToDB() Then
                    ' Links back to the notice when the grid supplies a positive InPreItemID. The
                    ' notice line's InItemID is updated in SQL, then the line's package quantity
                    ' is copied onto the receipt item and the item is saved a second time.
                    If CtlGridEdit1.CvtColNameToIdx("InPreItemID") >= 0 Then
                        lItemID = CInt(G_objService.SB_MyVal(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreItemID"))))
                        If lItemID > 0 Then
                            Dim oPreItem As New Fennoza.AWWMSMain.WMSInPreItem

                            oPreItem.SetService(G_objService)
                            If oPreItem.LoadFromDB(lItemID) Then
                                Dim strUpdateSQL As String

                                strUpdateSQL = "Update WMSInPreItem Set InItemID=" & oItem.InItemID.ToString() & " Where InPreItemID=" & lItemID.ToString()
                                G_objService.DB_ExecUpdateSQL(strUpdateSQL, False)

                                oItem.InPrePackageQty = oPreItem.InPrePackageQty
                                oItem.SaveToDB()
                            End If
                        End If
                    End If
                    ' Writes the new item ID into grid column 0 of this row.
                    CtlGridEdit1.CellData(i, 0) = oItem.InItemID
                Else
                    ' A failed row does not stop the loop. Only the message from the last failure
                    ' remains in m_strErrorMsg.
                    m_strErrorMsg = oItem.ErrorMessage
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' The grid's base query is narrowed to the notice's lines by appending an AND clause.
    ''' NewRowCount adds five empty rows for entry; SaveEditGrid skips them unless they get a
    ''' quantity and a cargo number.
    ''' </summary>
    Private Sub ShowData(ByVal lInPreMainID As Integer)

        CtlGridEdit1.AttSQL = " And WMSInPreItem.InPreMainID=" & lInPreMainID
        CtlGridEdit1.NewRowCount = 5
    End Sub


    Private Sub PrvCheck()

    End Sub
End Class
