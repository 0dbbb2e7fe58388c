Imports CalvoBex
Imports WelraVio

Imports DorneZo
Imports AlleVel
Imports Fennoza.AWSysPrevlige
Imports Fennoza.AWFinMain

Partial Public Class TMSHBLFeeQuickGroup
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' Public fields can be read by the page markup; of these, lOK changes when a save request is
    ''' handled.
    ''' </summary>
    Public lOrderBillID As Int32
    Public strFeeGroupNo As String
    Public strCustomerNo As String
    ''' <summary>
    ''' Becomes 1 only after SaveFeeToDB has run through every row of a save request and every row
    ''' saved, and stays 0 on other requests.
    ''' </summary>
    Public lOK As Integer = 0
    Public Otype As Integer

    Private oMakeFee As New FunMakeFee

    Public omte As New MTEmployee()

    Protected oOBL As New SvcCBWholeBill

    ''' <summary>
    ''' SaveFeeToDB declares its own local FinFee with this name, so fee saving does not go through
    ''' this field.
    ''' </summary>
    Public oFinFee As New FinFee
    ''' <summary>
    ''' Order bill ID given to every new row's account and fee records, in SaveFeeToDB and again in
    ''' SubSetAllID.
    ''' </summary>
    Private lOBL As Integer
    ''' <summary>
    ''' Credit or debit direction written to every row when the grid has a CreditDebitType column;
    ''' the cell's own value is not read.
    ''' </summary>
    Private lCreditDebitType As Int32
    ''' <summary>
    ''' Set by SaveFeeToDB when any row's save fails.
    ''' </summary>
    Private bSaveFailed As Boolean

    ''' <summary>
    ''' Wires the page Load event by hand, because the Page_Load name alone does not attach it.
    ''' </summary>
    Public Sub New()
        AddHandler Load, AddressOf Page_Load
    End Sub

    ''' <summary>
    ''' Takes the order bill (OrderBillID) and the fee direction (CreditDebitType) from the request,
    ''' limits the fee group picker to the order's customer, and fills the grid from a newly picked
    ''' fee group; the first request offers five blank rows.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oMakeFee.SetService(G_objService)
        lOBL = CInt(G_objService.SB_MyVal(Request("OrderBillID")))
        lOrderBillID = lOBL
        lCreditDebitType = CInt(G_objService.SB_MyVal(Request("CreditDebitType")))
        If lOBL < 1 Then
            mtFeeGroupNo.Locked = True
            BtnSave.Disabled = True
            m_strErrorMsg = "参数OrderBillID不能为空!"
            Exit Sub
        End If
        Dim rs As ADODB.Recordset = G_objService.DB_ExecSelectSQL("Select CustomerNo From SvcOrderBill,SvcOrderCustomer Where SvcOrderBill.OrderCustomerID=SvcOrderCustomer.OrderCustomerID And SvcOrderBill.OrderBillID=" & lOBL, False)
        If Not rs.EOF Then
            strCustomerNo = G_objService.SB_MyTrim(rs.Fields(0).Value)
            mtFeeGroupNo.AttSQL = " And (CustomerNo='" & Replace(strCustomerNo, "'", "''") & "' Or CustomerNo='')"
        End If
        strFeeGroupNo = mtFeeGroupNo.Value
        If strFeeGroupNo.Length > 0 And ViewState("FeeGroupNo") <> strFeeGroupNo Then
            '重新载入费用组
            CtlGridEdit1.ClearGridCtl(0)
            oMakeFee.LoadFromFeeGroup(strFeeGroupNo, 0, lOBL, 1)
            For i As Integer = 0 To oMakeFee.PriceFeeItems.Count - 1
                CtlGridEdit1.AddRow()
                CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("FeeTypeNo")) = oMakeFee.PriceFeeItems(i).FeeTypeNo
                CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("FeeObjectNo")) = oMakeFee.PriceFeeItems(i).FeeObjectNo
                CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("CreditDebitType")) = lCreditDebitType
                CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("AccountType")) = oMakeFee.PriceFeeItems(i).AccountType
                CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("CurrencyType")) = oMakeFee.PriceFeeItems(i).CurrencyType
                CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("AccountPayType")) = oMakeFee.PriceFeeItems(i).FeePayType
                CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("Unit")) = oMakeFee.PriceFeeItems(i).Unit
                CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("UnitPrice")) = oMakeFee.PriceFeeItems(i).UnitPrice
                CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TotalFeeAmount")) = oMakeFee.PriceFeeItems(i).FeeAmount
                CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TaxAmount")) = oMakeFee.PriceFeeItems(i).TaxAmount
                CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("FeeNote")) = oMakeFee.PriceFeeItems(i).FeeNote
            Next
            ViewState("FeeGroupNo") = strFeeGroupNo
        End If
        If Not IsPostBack Then CtlGridEdit1.NewRowCount = 5
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
    End Sub

    ''' <summary>
    ''' SaveFeeToDB runs before lOK is set, so lOK is 1 only once the whole grid has been processed
    ''' and no row failed to save.
    ''' </summary>
    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        Call SaveFeeToDB()
        If Not bSaveFailed Then lOK = 1
    End Sub

    ''' <summary>
    ''' Turns each grid row into one FinFee, which holds a paired account record (Obj_Acc) and fee
    ''' record (Obj_Fee). Most fields get the same grid value on both records. A failed save is
    ''' logged and the loop goes on; the dialog then stays open with a failure alert.
    ''' </summary>
    Private Sub SaveFeeToDB()
        bSaveFailed = False
        ' One FinFee is reused for all rows; LoadFromDB or ClearData at the top of each pass
        ' resets it, so no values carry over from the previous row.
        Dim oFinFee As New FinFee
        Call oFinFee.SetService(G_objService)

        For i As Integer = 0 To CtlGridEdit1.Rows - 1
            ' Column 0 holds the row's fee ID. A positive number loads that existing fee for
            ' editing. Blank, zero or non-numeric text builds a new fee tied to the order bill and
            ' to any IDs passed in the request.
            If G_objService.SB_MyVal(CtlGridEdit1.CellData(i, 0)) > 0 Then
                oFinFee.LoadFromDB(CtlGridEdit1.CellData(i, 0))
            Else
                oFinFee.ClearData()
                oFinFee.Obj_Acc.OrderBillID = lOBL
                oFinFee.Obj_Fee.OrderBillID = lOBL
                Call SubSetAllID(oFinFee)
            End If

            ' A negative index means the grid has no such column. The field then keeps the value
            ' loaded from the database, or the cleared default for a new row.
            If CtlGridEdit1.CvtColNameToIdx("FeeObjectNo") >= 0 Then
                oFinFee.Obj_Acc.FeeObjectNo = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("FeeObjectNo"))
                oFinFee.Obj_Fee.FeeObjectNo = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("FeeObjectNo"))
            End If
            If CtlGridEdit1.CvtColNameToIdx("FeeTypeNo") >= 0 Then
                oFinFee.Obj_Acc.FeeTypeNo = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("FeeTypeNo"))
                oFinFee.Obj_Fee.FeeTypeNo = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("FeeTypeNo"))
            End If
            If CtlGridEdit1.CvtColNameToIdx("AccountType") >= 0 Then
                oFinFee.Obj_Acc.AccountType = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("AccountType"))
                oFinFee.Obj_Fee.AccountType = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("AccountType"))
            End If
            If CtlGridEdit1.CvtColNameToIdx("DepartmentNo") >= 0 Then
                oFinFee.Obj_Fee.DepartmentNo = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("DepartmentNo"))
                oFinFee.Obj_Acc.DepartmentNo = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("DepartmentNo"))
            End If

            ' Only the column's presence is tested; the value always comes from lCreditDebitType.
            If CtlGridEdit1.CvtColNameToIdx("CreditDebitType") >= 0 Then
                oFinFee.Obj_Acc.CreditDebitType = lCreditDebitType
                oFinFee.Obj_Fee.CreditDebitType = lCreditDebitType
            End If

            If CtlGridEdit1.CvtColNameToIdx("CurrencyType") >= 0 Then
                oFinFee.Obj_Acc.CurrencyType = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("CurrencyType"))
                oFinFee.Obj_Fee.CurrencyType = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("CurrencyType"))
            End If

            If CtlGridEdit1.CvtColNameToIdx("UnitPrice") >= 0 Then
                oFinFee.Obj_Acc.UnitPrice = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("UnitPrice"))
                oFinFee.Obj_Fee.UnitPrice = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("UnitPrice"))
            End If


            If CtlGridEdit1.CvtColNameToIdx("Unit") >= 0 Then
                oFinFee.Obj_Acc.Unit = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("Unit"))
                oFinFee.Obj_Fee.Unit = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("Unit"))
            End If
            ' The grid total goes to TotalFeeAmount on the account record but to FeeAmount on the
            ' fee record.
            If CtlGridEdit1.CvtColNameToIdx("TotalFeeAmount") >= 0 Then
                oFinFee.Obj_Acc.TotalFeeAmount = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TotalFeeAmount"))
                oFinFee.Obj_Fee.FeeAmount = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TotalFeeAmount"))
            End If


            If CtlGridEdit1.CvtColNameToIdx("TaxRateType") >= 0 Then
                oFinFee.Obj_Acc.TaxRateType = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TaxRateType"))
                oFinFee.Obj_Fee.TaxRateType = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TaxRateType"))
            End If

            ' Only the account record has a total tax field, so this column is not copied to the
            ' fee record.
            If CtlGridEdit1.CvtColNameToIdx("TotalTaxAmount") >= 0 Then
                oFinFee.Obj_Acc.TotalTaxAmount = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TotalTaxAmount"))
            End If
            If CtlGridEdit1.CvtColNameToIdx("TaxAmount") >= 0 Then
                oFinFee.Obj_Acc.TaxAmount = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TaxAmount"))
                oFinFee.Obj_Fee.TaxAmount = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TaxAmount"))
            End If


            ' Names differ between the records: AccountPayType feeds FeePayType, and FeeNote feeds
            ' AccountNote on the account side.
            If CtlGridEdit1.CvtColNameToIdx("AccountPayType") >= 0 Then
                oFinFee.Obj_Acc.AccountPayType = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("AccountPayType"))
                oFinFee.Obj_Fee.FeePayType = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("AccountPayType"))
            End If
            If CtlGridEdit1.CvtColNameToIdx("FeeNote") >= 0 Then
                oFinFee.Obj_Acc.AccountNote = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("FeeNote"))
                oFinFee.Obj_Fee.FeeNote = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("FeeNote"))
            End If

            ' A non-zero ObjStatus marks a record that was loaded, and it is saved with no further
            ' checks. Zero marks a new record, which is stamped and then filtered before saving.
            If oFinFee.Obj_Acc.ObjStatus <> 0 Then
                If oFinFee.SaveToDBNew() Then
                Else
                    G_objService.Sys_WriteDebug("", oFinFee.ErrorMessage)
                    bSaveFailed = True
                End If
            Else
                oFinFee.Obj_Acc.InnerType = 100
                oFinFee.Obj_Acc.MakingDate = Now()
                ' Login parameter 101 is recorded as the making person on both records.
                oFinFee.Obj_Acc.MakingPersonNo = G_objService.LG_GetParaStr(101)
                oFinFee.Obj_Acc.MakingDate = Now()
                oFinFee.Obj_Fee.MakingPersonNo = G_objService.LG_GetParaStr(101)
                ' For new rows this replaces any DepartmentNo taken from the grid on the fee
                ' record with login parameter 100. The account record keeps the grid value.
                oFinFee.Obj_Fee.DepartmentNo = G_objService.LG_GetParaStr(100)
                ' A new row is skipped silently unless all three hold: the amount is non-zero,
                ' FeeObjectNo is non-empty and FeeTypeNo is non-empty. For example, a row with
                ' amount 0 and both codes filled is not saved.
                If oFinFee.Obj_Acc.TotalFeeAmount <> 0 And Len(oFinFee.Obj_Acc.FeeObjectNo) > 0 And Len(oFinFee.Obj_Acc.FeeTypeNo) > 0 Then
                    '只有金额不为零，和不可以添加的费用类别编号才可以保存
                    If oFinFee.SaveToDBNew() Then
                        ' Writes the new fee ID back into column 0, so that cell matches the saved
                        ' record.
                        CtlGridEdit1.CellData(i, 0) = oFinFee.Obj_Fee.OrderFeeID
                    Else

                        G_objService.Sys_WriteDebug("", oFinFee.ErrorMessage)
                        bSaveFailed = True
                    End If
                End If

            End If

        Next
        ' On success, shows an alert and calls the parent page's G_DialogClose with 1 to close the
        ' dialog. If any row failed, shows a failure alert and keeps the dialog and grid.
        If bSaveFailed Then
            Response.Write("<script>alert('Save failed!');</script>")
        Else
            Response.Write("<script>alert('Save Successfully!'); parent.G_DialogClose(1);</script>")
            CtlGridEdit1.ClearGridCtl(0)
        End If
    End Sub

    ''' <summary>
    ''' Fills the link IDs of a new fee from request values. Request.Item searches the query string,
    ''' then form, cookies and server variables. Each value is copied only when it converts to a
    ''' number above zero, so a missing, zero or non-numeric value leaves the cleared default.
    ''' </summary>
    Private Sub SubSetAllID(ByRef oFin As FinFee)
        ' The request value only decides whether to assign; the ID stored is lOBL, not the
        ' request's number.
        If G_objService.SB_MyVal(Request.Item("OrderBillID")) > 0 Then
            oFin.Obj_Acc.OrderBillID = lOBL
            oFin.Obj_Fee.OrderBillID = lOBL
        End If

        If G_objService.SB_MyVal(Request.Item("ConBillID")) > 0 Then
            oFin.Obj_Fee.ConBillID = G_objService.SB_MyVal(Request.Item("ConBillID"))
        End If

        If G_objService.SB_MyVal(Request.Item("FinInterfaceID")) > 0 Then
            oFin.Obj_Fee.FinInterfaceID = G_objService.SB_MyVal(Request.Item("FinInterfaceID"))
        End If

        If G_objService.SB_MyVal(Request.Item("InMainID")) > 0 Then
            oFin.Obj_Fee.InMainID = G_objService.SB_MyVal(Request.Item("InMainID"))
        End If

        If G_objService.SB_MyVal(Request.Item("InvoiceID")) > 0 Then
            oFin.Obj_Fee.InvoiceID = G_objService.SB_MyVal(Request.Item("InvoiceID"))
        End If

        If G_objService.SB_MyVal(Request.Item("OrderProcessID")) > 0 Then
            oFin.Obj_Fee.OrderProcessID = G_objService.SB_MyVal(Request.Item("OrderProcessID"))
        End If

        If G_objService.SB_MyVal(Request.Item("OutPreMainID")) > 0 Then
            oFin.Obj_Fee.OutPreMainID = G_objService.SB_MyVal(Request.Item("OutPreMainID"))
        End If

        If G_objService.SB_MyVal(Request.Item("OutMainID")) > 0 Then
            oFin.Obj_Fee.OutMainID = G_objService.SB_MyVal(Request.Item("OutMainID"))
        End If

        ' The request key CarBillID fills the fee's TrkCarBillID field.
        If G_objService.SB_MyVal(Request.Item("CarBillID")) > 0 Then
            oFin.Obj_Fee.TrkCarBillID = G_objService.SB_MyVal(Request.Item("CarBillID"))
        End If

        If G_objService.SB_MyVal(Request.Item("TrkCarDetailID")) > 0 Then
            oFin.Obj_Fee.TrkCarDetailID = G_objService.SB_MyVal(Request.Item("TrkCarDetailID"))
        End If

        If G_objService.SB_MyVal(Request.Item("TruckBillID")) > 0 Then
            oFin.Obj_Fee.TruckBillID = G_objService.SB_MyVal(Request.Item("TruckBillID"))
        End If

        If G_objService.SB_MyVal(Request.Item("VoucherID")) > 0 Then
            oFin.Obj_Fee.VoucherID = G_objService.SB_MyVal(Request.Item("VoucherID"))
        End If

        If G_objService.SB_MyVal(Request.Item("FinInterfaceID")) > 0 Then
            oFin.Obj_Fee.FinInterfaceID = G_objService.SB_MyVal(Request.Item("FinInterfaceID"))
        End If

        If G_objService.SB_MyVal(Request.Item("Out1ID")) > 0 Then
            oFin.Obj_Fee.Out1ID = G_objService.SB_MyVal(Request.Item("Out1ID"))
        End If

        If G_objService.SB_MyVal(Request.Item("Out2ID")) > 0 Then
            oFin.Obj_Fee.Out2ID = G_objService.SB_MyVal(Request.Item("Out2ID"))
        End If

        If G_objService.SB_MyVal(Request.Item("Out3ID")) > 0 Then
            oFin.Obj_Fee.Out3ID = G_objService.SB_MyVal(Request.Item("Out3ID"))
        End If

        If G_objService.SB_MyVal(Request.Item("Out4ID")) > 0 Then
            oFin.Obj_Fee.Out4ID = G_objService.SB_MyVal(Request.Item("Out4ID"))
        End If

        If G_objService.SB_MyVal(Request.Item("Out5ID")) > 0 Then
            oFin.Obj_Fee.Out5ID = G_objService.SB_MyVal(Request.Item("Out5ID"))
        End If

        If G_objService.SB_MyVal(Request.Item("UnitType")) > 0 Then
            oFin.Obj_Fee.UnitType = G_objService.SB_MyVal(Request.Item("UnitType"))
        End If

    End Sub
End Class
