Imports System.Web.UI
Imports CalvoBex.SysConst
Imports AWSvcMain
Imports Fennoza.AWWMSMain

Partial Class TMSFeeInputGrp
    Inherits WelraVio.SysPageBase

    '***************************************************************
    '*  用于从业务单中批量录入财务费用的页面
    '***************************************************************
    Public lOrderBillID As Integer '订单ID（取外部参数FromBillID)
    Public strFeeGroupNo As String  '选择的费用套号
    Public strCustomerNo As String  '订单上的客户
    Public lOK As Integer   '用于通知WebForm_Assistant的ID，不得0
    Public lTrkCarBillID As Integer '运输计划ID
    '费用实例化
    Private oMakeFee As Fennoza.AWWMSMain.FunMakeFee


    Sub New()
        lOK = 0
        oMakeFee = New Fennoza.AWWMSMain.FunMakeFee
    End Sub

    ''' <summary>
    ''' Page_Load works out which bill the page serves from FromType and limits the fee group picker
    ''' to that bill's customer. When the chosen fee group differs from the last one loaded, it
    ''' refills the grid from the group. On every request it also reattaches the key-up total script
    ''' and sets the save button text. If no valid bill ID is found, the page is locked and nothing
    ''' further runs.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) _
                  Handles Me.Load
        ' The service must be attached before LoadFromFeeGroup is called further down.
        oMakeFee.SetService(G_objService)
        Dim lBillID As Integer = -1
        Dim strSQL As String = ""
        ' Only 50 (transport plan) and 0 (customer order) are handled; any other value leaves
        ' lBillID at -1 and strSQL empty, so the page locks below.
        Dim iFromType As Integer = CInt(G_objService.SB_MyVal(Request("FromType")))

        Select Case iFromType
            Case 50
                '运输计划业务单
                lBillID = CInt(G_objService.SB_MyVal(Request("TrkCarBillID")))
                ' Field 0 here is TruckCarrierNo, and the picker filter below uses field 0 as the
                ' customer number.
                strSQL = "Select TrkCarBill.TruckCarrierNo,TrkCarBill.TrkCarBillID,TrkCarBill.OrderBillID from TrkCarBill " _
                            & "where TrkCarBillID=" & lBillID
            Case 0
                '委托业务单
                lBillID = CInt(G_objService.SB_MyVal(Request("OrderBillID")))
                ' CustomerNo comes first as FeeObjNo so that field 0 is the customer for the
                ' picker filter in this case too.
                strSQL = "Select CustomerNo AS FeeObjNo,SvcOrderBill.OrderBillID From SvcOrderBill,SvcOrderCustomer " _
                            & "Where SvcOrderBill.OrderCustomerID=SvcOrderCustomer.OrderCustomerID And SvcOrderBill.OrderBillID=" & lBillID
        End Select

        ' This is reached for a missing, zero or negative ID and for an unknown FromType. The
        ' picker is locked and saving disabled before exiting, so the grid is never filled.
        If lBillID < 1 Then
            mtFeeGroupNo.Locked = True
            BtnSave.Disabled = True
            m_strErrorMsg = "参数ID不能为空!"
            Exit Sub
        End If

        If lBillID > 0 And strSQL.Length > 0 Then
            Dim obr As ADODB.Recordset

            obr = G_objService.DB_ExecSelectSQL(strSQL, False)
            If (obr.EOF = False) Then
                ' The filter is appended to the picker's query so it offers the customer's own
                ' groups plus groups with a blank CustomerNo. For example, customer C001 gives "
                ' And (CustomerNo='C001' Or CustomerNo='')".
                mtFeeGroupNo.AttSQL = " And (CustomerNo='" & _
                G_objService.SB_MyTrim(obr.Fields(0).Value) & "' Or CustomerNo='')"
                ' Both queries return OrderBillID, so for a transport plan this is the order the
                ' plan belongs to.
                lOrderBillID = CInt(G_objService.SB_MyVal(obr.Fields("OrderBillID").Value))
            End If
        End If

        strFeeGroupNo = mtFeeGroupNo.Value
        ' ViewState keeps the group number last loaded, so the grid is rebuilt only when the
        ' selection changes. Grid edits made between postbacks therefore survive. An empty
        ' selection leaves the grid as it is.
        If ((strFeeGroupNo.Length > 0) And ViewState("FeeGroupNo") <> strFeeGroupNo) Then
            '重新载入费用组
            CtlGridEdit1.ClearGridCtl(0)
            ' New rows start with CreditDebitType "1".
            CtlGridEdit1.ColDefault(CtlGridEdit1.CvtColNameToIdx("CreditDebitType")) = "1"

            ' Fee items are built from the group for the bill type (FromType cast to the
            ' share-type enum) and the bill ID.
            oMakeFee.LoadFromFeeGroup(strFeeGroupNo, CType(iFromType, SvcTabShareTypeConstants), lBillID, 1)
            '填注费用单内容
            For i As Integer = 0 To oMakeFee.PriceFeeItems.Count - 1
                ' The grid was cleared just above, so the new row's index matches item i.
                CtlGridEdit1.AddRow()
                CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("CreditDebitType")) = oMakeFee.PriceFeeItems(i).CreditDebitType
                ' An item whose AccountType is 0 or 2 takes its account type from the charge side
                ' instead: CreditDebitType 1 gives 0 and 0 gives 2. For example, an item with
                ' AccountType 2 and CreditDebitType 1 shows 0. With any other CreditDebitType the
                ' cell is left unset.
                If oMakeFee.PriceFeeItems(i).AccountType = 0 Or oMakeFee.PriceFeeItems(i).AccountType = 2 Then
                    If oMakeFee.PriceFeeItems(i).CreditDebitType = 1 Then
                        CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("AccountType")) = 0
                    ElseIf oMakeFee.PriceFeeItems(i).CreditDebitType = 0 Then
                        CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("AccountType")) = 2
                    End If
                Else
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("AccountType")) = oMakeFee.PriceFeeItems(i).AccountType
                End If
                CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("ClassNo")) = oMakeFee.PriceFeeItems(i).ClassNo
                CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("CurrencyType")) = oMakeFee.PriceFeeItems(i).CurrencyType
                CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("FeeAmount")) = oMakeFee.PriceFeeItems(i).FeeAmount
                CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("FeeNote")) = oMakeFee.PriceFeeItems(i).FeeNote
                CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("FeeObjectNo")) = oMakeFee.PriceFeeItems(i).FeeObjectNo
                CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("FeePayType")) = oMakeFee.PriceFeeItems(i).FeePayType
                CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("FeeTypeNo")) = oMakeFee.PriceFeeItems(i).FeeTypeNo
                CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("Unit")) = oMakeFee.PriceFeeItems(i).Unit
                CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("UnitPrice")) = oMakeFee.PriceFeeItems(i).UnitPrice
                CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TaxAmount")) = oMakeFee.PriceFeeItems(i).TaxAmount
                CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("UnitType")) = oMakeFee.PriceFeeItems(i).UnitType
            Next
            CtlGridEdit1.NewRowCount = 5
            ' Recording the loaded group stops the next postback from reloading over the user's
            ' edits.
            ViewState("FeeGroupNo") = strFeeGroupNo
        End If
        ' The script receives the column indexes of UnitPrice, Unit and FeeAmount, so
        ' OnGridTotalFee can recalculate the amount in the same row on key-up. It is set on every
        ' request, not only when the grid is reloaded.
        Dim strScriptXX As String = "onkeyup|OnGridTotalFee(%ROW%," & CtlGridEdit1.CvtColNameToIdx("UnitPrice") & "," & _
              CtlGridEdit1.CvtColNameToIdx("Unit") & "," & _
              CtlGridEdit1.CvtColNameToIdx("FeeAmount") & ")"
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("UnitPrice")) = strScriptXX
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("Unit")) = strScriptXX


        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
    End Sub

    '这个函数只用于填写系统生成主单据
    '保存:表格中有费用代码的每一行新增为本单费用
    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        Dim oFee As AWSvcMain.SvcOrderFee
        Dim lCol As Integer
        lOK = 1
        For lRow As Integer = 0 To CtlGridEdit1.Rows - 1
            If G_objService.SB_MyTrim(CtlGridEdit1.CellData(lRow, CtlGridEdit1.CvtColNameToIdx("FeeTypeNo"))).Length > 0 Then
                oFee = New AWSvcMain.SvcOrderFee
                oFee.SetService(G_objService)
                oFee.OrderBillID = lOrderBillID
                SubSetAllID(oFee)
                For Each strField As String In New String() {"FeeTypeNo", "FeeObjectNo", "FeeNote", "ClassNo", "CreditDebitType", "AccountType", "CurrencyType", "FeePayType", "UnitType", "Unit", "UnitPrice", "FeeAmount", "TaxAmount"}
                    lCol = CtlGridEdit1.CvtColNameToIdx(strField)
                    If lCol >= 0 Then CallByName(oFee, strField, CallType.Let, IIf(strField Like "Fee[TON]*" Or strField = "ClassNo", G_objService.SB_MyTrim(CtlGridEdit1.CellData(lRow, lCol)), G_objService.SB_MyVal(CtlGridEdit1.CellData(lRow, lCol))))
                Next
                oFee.MakingDate = Now
                oFee.MakingPersonNo = G_objService.LG_GetParaStr(101)
                If Not oFee.SaveToDB() Then
                    lOK = 0
                    m_strErrorMsg &= oFee.ErrorMessage
                End If
            End If
        Next
    End Sub

    Private Sub SubSetAllID(ByVal oFee As SvcOrderFee)
        ' Each request ID is copied onto the fee only when its value is positive; a missing or
        ' zero value leaves the fee's existing field unchanged.
        If G_objService.SB_MyVal(Request("HBillID")) > 0 Then oFee.HBillID = CInt(G_objService.SB_MyVal(Request("HBillID")))
        If G_objService.SB_MyVal(Request("ConBillID")) > 0 Then oFee.ConBillID = CInt(G_objService.SB_MyVal(Request("ConBillID")))
        If G_objService.SB_MyVal(Request("FinInterfaceID")) > 0 Then oFee.FinInterfaceID = CInt(G_objService.SB_MyVal(Request("FinInterfaceID")))
        If G_objService.SB_MyVal(Request("InMainID")) > 0 Then oFee.InMainID = CInt(G_objService.SB_MyVal(Request("InMainID")))
        If G_objService.SB_MyVal(Request("InvoiceID")) > 0 Then oFee.InvoiceID = CInt(G_objService.SB_MyVal(Request("InvoiceID")))
        If G_objService.SB_MyVal(Request("OrderProcessID")) > 0 Then oFee.OrderProcessID = CInt(G_objService.SB_MyVal(Request("OrderProcessID")))
        If G_objService.SB_MyVal(Request("OutPreMainID")) > 0 Then oFee.OutPreMainID = CInt(G_objService.SB_MyVal(Request("OutPreMainID")))
        If G_objService.SB_MyVal(Request("OutMainID")) > 0 Then oFee.OutMainID = CInt(G_objService.SB_MyVal(Request("OutMainID")))
        If G_objService.SB_MyVal(Request("TrkCarBillID")) > 0 Then oFee.TrkCarBillID = CInt(G_objService.SB_MyVal(Request("TrkCarBillID")))
        If G_objService.SB_MyVal(Request("TrkCarDetailID")) > 0 Then oFee.TrkCarDetailID = CInt(G_objService.SB_MyVal(Request("TrkCarDetailID")))
        If G_objService.SB_MyVal(Request("TruckBillID")) > 0 Then oFee.TruckBillID = CInt(G_objService.SB_MyVal(Request("TruckBillID")))
        If G_objService.SB_MyVal(Request("VoucherID")) > 0 Then oFee.VoucherID = CInt(G_objService.SB_MyVal(Request("VoucherID")))
        If G_objService.SB_MyVal(Request("FinInterfaceID")) > 0 Then oFee.FinInterfaceID = CInt(G_objService.SB_MyVal(Request("FinInterfaceID")))
        If G_objService.SB_MyVal(Request("Out1ID")) > 0 Then oFee.Out1ID = CInt(G_objService.SB_MyVal(Request("Out1ID")))
        If G_objService.SB_MyVal(Request("Out2ID")) > 0 Then oFee.Out2ID = CInt(G_objService.SB_MyVal(Request("Out2ID")))
        If G_objService.SB_MyVal(Request("Out3ID")) > 0 Then oFee.Out3ID = CInt(G_objService.SB_MyVal(Request("Out3ID")))
        If G_objService.SB_MyVal(Request("Out4ID")) > 0 Then oFee.Out4ID = CInt(G_objService.SB_MyVal(Request("Out4ID")))
        If G_objService.SB_MyVal(Request("Out5ID")) > 0 Then oFee.Out5ID = CInt(G_objService.SB_MyVal(Request("Out5ID")))
        ' UnitType is read from the request under the same positive-only rule as the IDs.
        If G_objService.SB_MyVal(Request("UnitType")) > 0 Then oFee.UnitType = CInt(G_objService.SB_MyVal(Request("UnitType")))
    End Sub

End Class
