Option Strict Off
Imports CalvoBex.SysConst
Imports ADODB
Imports System.Math
Imports System.Data.SqlClient
Imports CalvoBex.SysFunction
Imports CalvoBex.SysBase
Imports System.web
Imports AlleVel

Partial Public Class WMSFeeInputGrp
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Filled from the OrderBillID column of the order query; if it stays below 1 the page locks
    ''' itself and nothing else runs.
    ''' </summary>
    Public lOrderBillID As Int32
    Public strFeeGroupNo As String
    Public strCustomerNo As String
    Public lOK As Int32 = 0
    ''' <summary>
    ''' Shared between loading and grid filling; SetService must run before LoadFromFeeGroup, which
    ''' is why Page_Load calls it first.
    ''' </summary>
    Dim oMakeFee As New Fennoza.AWWMSMain.FunMakeFee
    ''' <summary>
    ''' Runs on every load and postback. It resolves the source order from the request, limits the
    ''' fee-group picker to that order's customer and reloads the grid only when the picked group
    ''' changes. Finally it wires the client-side price script and the save button captions.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        oMakeFee.SetService(G_objService)
        Dim MainID As Int32 = -1
        Dim strSQL As String = ""
        ' FromType picks the header table to query: 20 inbound, 21 outbound, 23 pre-outbound, 0
        ' the order bill. Any other value, including 22, builds no SQL and leaves MainID at -1, so
        ' the check below stops the page.
        Dim i As Int32 = G_objService.SB_MyVal(Request("FromType"))
        Select Case i
            Case 20                      '入库账单账单(WMS)
                ' The ID is taken only when positive, so a missing or non-numeric InMainID keeps
                ' MainID at -1.
                If G_objService.SB_MyVal(Request("InMainID")) > 0 Then MainID = G_objService.SB_MyVal(Request("InMainID"))
                strSQL = "Select InCustomerNo AS FeeObjNo,WMSInMain.OrderBillID From WMSInMain Where WMSInMain.InMainID=" & MainID
            Case 21                 '出库账单账单(WMS)
                If G_objService.SB_MyVal(Request("OutMainID")) > 0 Then MainID = G_objService.SB_MyVal(Request("OutMainID"))
                strSQL = "Select OutCustomerNo AS FeeObjNo,WMSOutMain.OrderBillID From WMSOutMain Where WMSOutMain.OutMainID=" & MainID
            Case 22                     '盘点账单(RF)
            Case 23 '预出库账单(WMS)
                If G_objService.SB_MyVal(Request("OutPreMainID")) > 0 Then MainID = G_objService.SB_MyVal(Request("OutPreMainID"))
                strSQL = "Select PreOutCustomerNo AS FeeObjNo,WMSOutPreMain.OrderBillID From WMSOutPreMain Where WMSOutPreMain.OutPreMainID=" & MainID
            Case 0                 '托单费用
                ' Unlike the other cases the value is copied without a sign test, so 0 or a
                ' negative OrderBillID reaches the MainID check directly.
                MainID = G_objService.SB_MyVal(Request("OrderBillID"))
                strSQL = "Select CustomerNo AS FeeObjNo,SvcOrderBill.OrderBillID From SvcOrderBill,SvcOrderCustomer Where SvcOrderBill.OrderCustomerID=SvcOrderCustomer.OrderCustomerID And SvcOrderBill.OrderBillID=" & MainID
        End Select
        ' Locking the picker and disabling save keeps staff from choosing or saving fees with no
        ' order to attach them to.
        If MainID < 1 Then
            mtFeeGroupNo.Locked = True
            BtnSave.Disabled = True
            m_strErrorMsg = "参数MainID不能为空!"
            Exit Sub
        End If
        ' Both queries return the customer number first and OrderBillID second, so Fields(0) below
        ' is always the fee object's customer.
        If MainID > 0 And strSQL.Length > 0 Then
            Dim oRec As Recordset
            oRec = G_objService.DB_ExecSelectSQL(strSQL, False)
            If Not oRec.EOF Then
                ' Limits selectable groups to this customer's groups plus shared groups with an
                ' empty CustomerNo; single quotes are doubled so a customer such as O'Neil becomes
                ' 'O''Neil' inside the literal.
                mtFeeGroupNo.AttSQL = " And (CustomerNo='" & Replace(G_objService.SB_MyTrim(oRec.Fields(0).Value), "'", "''") & "' Or CustomerNo='')"
                lOrderBillID = G_objService.SB_MyVal(oRec("OrderBillID").Value)
            End If
        End If
        ' Also reached when the query returns no row, since lOrderBillID then keeps its default of
        ' 0.
        If lOrderBillID < 1 Then
            mtFeeGroupNo.Locked = True
            BtnSave.Disabled = True
            m_strErrorMsg = "费用对应托单ID不能为空!"
            Exit Sub
        End If
        strFeeGroupNo = mtFeeGroupNo.Value
        '新增加代码========================================================================begin
        If strFeeGroupNo.Length > 0 And ViewState("FeeGroupNo") <> strFeeGroupNo Then
            ' ViewState holds the last loaded group, so the grid is cleared and rebuilt only when
            ' the selection changes; postbacks with the same group keep the staff's edits.
            CtlGridEdit1.ClearGridCtl(0)
            ' New rows typed in by hand start with CreditDebitType "1".
            CtlGridEdit1.ColDefault(CtlGridEdit1.CvtColNameToIdx("CreditDebitType")) = "1"
            ' The variable i still holds FromType here; the loop below reuses it as the row
            ' counter, so FromType is gone after this line.
            oMakeFee.LoadFromFeeGroup(strFeeGroupNo, i, MainID, 1)
            ' The grid was just cleared, so row i lines up with item i.
            For i = 0 To oMakeFee.PriceFeeItems.Count - 1
                CtlGridEdit1.AddRow()
                CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("CreditDebitType")) = oMakeFee.PriceFeeItems.Item(i).CreditDebitType
                ' Receivable or payable items get a grid account type from their direction: credit
                ' gives 0 and debit gives 2. Any other direction leaves the cell unset, and other
                ' account types are copied unchanged.
                If oMakeFee.PriceFeeItems.Item(i).AccountType = SvcAccountTypeConstants.SvcAccountTypeConstantsReceivable Or oMakeFee.PriceFeeItems.Item(i).AccountType = SvcAccountTypeConstants.AccountPayable Then
                    If oMakeFee.PriceFeeItems.Item(i).CreditDebitType = SvcCreditDebitConstants.SvcCreditDebitConstantsCredit Then
                        CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("AccountType")) = 0
                    ElseIf oMakeFee.PriceFeeItems.Item(i).CreditDebitType = SvcCreditDebitConstants.SvcCreditDebitConstantsDebit Then
                        CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("AccountType")) = 2
                    End If
                Else
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("AccountType")) = oMakeFee.PriceFeeItems.Item(i).AccountType
                End If

                CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("ClassNo")) = oMakeFee.PriceFeeItems.Item(i).ClassNo
                CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("CurrencyType")) = oMakeFee.PriceFeeItems.Item(i).CurrencyType
                CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("FeeAmount")) = oMakeFee.PriceFeeItems.Item(i).FeeAmount
                CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("FeeNote")) = oMakeFee.PriceFeeItems.Item(i).FeeNote
                CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("FeeObjectNo")) = oMakeFee.PriceFeeItems.Item(i).FeeObjectNo
                CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("FeePayType")) = oMakeFee.PriceFeeItems.Item(i).FeePayType
                CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("FeeTypeNo")) = oMakeFee.PriceFeeItems.Item(i).FeeTypeNo
                CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("Unit")) = oMakeFee.PriceFeeItems.Item(i).Unit
                CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("UnitPrice")) = oMakeFee.PriceFeeItems.Item(i).UnitPrice

                CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TaxAmount")) = oMakeFee.PriceFeeItems.Item(i).TaxAmount
                CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("UnitType")) = oMakeFee.PriceFeeItems.Item(i).UnitType
            Next
            ' Adds five blank rows after the loaded lines for extra fees.
            CtlGridEdit1.NewRowCount = 5
            ' Recorded only after a successful fill, so a failure in the loop leaves the old group
            ' stored.
            ViewState("FeeGroupNo") = strFeeGroupNo
        End If
        '新增加代码========================================================================end

        Dim strFinterFaceGridCtlScript As String
        ' Built as "event|call". For example, with UnitPrice at index 5, Unit at 4 and FeeAmount
        ' at 3, this gives "onkeyup|OnGridTotalFee(%ROW%,5,4,3)", with %ROW% left as a token in
        ' the string.
        strFinterFaceGridCtlScript = "onkeyup|OnGridTotalFee(%ROW%," & CtlGridEdit1.CvtColNameToIdx("UnitPrice") & "," & CtlGridEdit1.CvtColNameToIdx("Unit") & "," & CtlGridEdit1.CvtColNameToIdx("FeeAmount") & ")"
        ' The handler goes on both UnitPrice and Unit, so a key press in either column calls it.
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("UnitPrice")) = strFinterFaceGridCtlScript
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("Unit")) = strFinterFaceGridCtlScript
        ' The button text and tooltip are looked up from the caption table on every load, not held
        ' in markup.
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)    '保存
        BtnSave.Attributes.Item("title") = G_objService.DB_GetFieldCaption(7004009)
    End Sub
    ''' <summary>
    ''' Copies each positive ID from the query string or form onto the fee. A zero, missing or
    ''' non-numeric value leaves that fee field untouched, so values already on oFee are never
    ''' overwritten by them.
    ''' </summary>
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

    Private Sub SubSetAllID(ByVal oFee As AWSvcMain.SvcOrderFee)
        If G_objService.SB_MyVal(Request("HBillID")) > 0 Then oFee.HBillID = G_objService.SB_MyVal(Request("HBillID"))
        If G_objService.SB_MyVal(Request("ConBillID")) > 0 Then oFee.ConBillID = G_objService.SB_MyVal(Request("ConBillID"))
        If G_objService.SB_MyVal(Request("FinInterfaceID")) > 0 Then oFee.FinInterfaceID = G_objService.SB_MyVal(Request("FinInterfaceID"))
        If G_objService.SB_MyVal(Request("InMainID")) > 0 Then oFee.InMainID = G_objService.SB_MyVal(Request("InMainID"))
        If G_objService.SB_MyVal(Request("InvoiceID")) > 0 Then oFee.InvoiceID = G_objService.SB_MyVal(Request("InvoiceID"))
        If G_objService.SB_MyVal(Request("OrderProcessID")) > 0 Then oFee.OrderProcessID = G_objService.SB_MyVal(Request("OrderProcessID"))
        If G_objService.SB_MyVal(Request("OutPreMainID")) > 0 Then oFee.OutPreMainID = G_objService.SB_MyVal(Request("OutPreMainID"))
        If G_objService.SB_MyVal(Request("OutMainID")) > 0 Then oFee.OutMainID = G_objService.SB_MyVal(Request("OutMainID"))
        If G_objService.SB_MyVal(Request("TrkCarBillID")) > 0 Then oFee.TrkCarBillID = G_objService.SB_MyVal(Request("TrkCarBillID"))
        If G_objService.SB_MyVal(Request("TrkCarDetailID")) > 0 Then oFee.TrkCarDetailID = G_objService.SB_MyVal(Request("TrkCarDetailID"))
        If G_objService.SB_MyVal(Request("TruckBillID")) > 0 Then oFee.TruckBillID = G_objService.SB_MyVal(Request("TruckBillID"))
        If G_objService.SB_MyVal(Request("VoucherID")) > 0 Then oFee.VoucherID = G_objService.SB_MyVal(Request("VoucherID"))
        If G_objService.SB_MyVal(Request("FinInterfaceID")) > 0 Then oFee.FinInterfaceID = G_objService.SB_MyVal(Request("FinInterfaceID"))
        If G_objService.SB_MyVal(Request("Out1ID")) > 0 Then oFee.Out1ID = G_objService.SB_MyVal(Request("Out1ID"))
        If G_objService.SB_MyVal(Request("Out2ID")) > 0 Then oFee.Out2ID = G_objService.SB_MyVal(Request("Out2ID"))
        If G_objService.SB_MyVal(Request("Out3ID")) > 0 Then oFee.Out3ID = G_objService.SB_MyVal(Request("Out3ID"))
        If G_objService.SB_MyVal(Request("Out4ID")) > 0 Then oFee.Out4ID = G_objService.SB_MyVal(Request("Out4ID"))
        If G_objService.SB_MyVal(Request("Out5ID")) > 0 Then oFee.Out5ID = G_objService.SB_MyVal(Request("Out5ID"))
        ' UnitType is taken from the request too, not from the grid row.
        If G_objService.SB_MyVal(Request("UnitType")) > 0 Then oFee.UnitType = G_objService.SB_MyVal(Request("UnitType"))
    End Sub
    '----------------------------------------------------------------------------
End Class
'-----------------------------------------------------------------------------------------------------------------------------------------------------------------
