Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports CalvoBex
Imports CalvoBex.SysConst
Imports WelraVio
Imports WelraVio.CustomControls
Imports Fennoza.AWSysPrevlige.MTEmployee
Imports RenveTor
Imports LanleTec.SvcOrderFee
Imports DorneZo.SvcCBWholeBill
Imports RenveTor.SvcFinInterface
Imports Fennoza.AWFinMain


Partial Public Class TMSOrderItemQuick
    Inherits WelraVio.SysPageBase


    Public lOrderBillID As Int32 '分摊的主单
    Public strFeeGroupNo As String '分摊的项目组
    Public strCustomerNo As String '客户
    ''' <summary>
    ''' Set to 1 once BtnSave's handler has run. A new page object is built per request, so it
    ''' starts at 0 on every request, including the one that saves.
    ''' </summary>
    Public lOK As Int32 = 0
    Public Otype As Int32
    Dim oMakeFee As New FunMakeFee
    Public omte As New Fennoza.AWSysPrevlige.MTEmployee
    Protected oOBL As New DorneZo.SvcCBWholeBill
    Public oFinFee As New Fennoza.AWFinMain.FinFee

    ''' <summary>
    ''' Order bill ID given to every new row, on both the account and fee parts, in SaveFeeToDB and
    ''' SubSetAllID.
    ''' </summary>
    Private lOBL As Int32 'FinFee 参数
    ''' <summary>
    ''' Copied to every row on save whenever the grid has a CreditDebitType column; the cell's own
    ''' value is never read.
    ''' </summary>
    Private lCreditDebitType As Int32 '0不,1入账,2出账

    ''' <summary>
    ''' Hooks Page_Load to the page's Load event at construction.
    ''' </summary>
    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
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
    ''' Runs the grid save, then raises lOK; an exception thrown inside SaveFeeToDB leaves lOK at 0.
    ''' </summary>
    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles BtnSave.ServerClick '入账

        SaveFeeToDB()
        lOK = 1
    End Sub
    ''' <summary>
    ''' Walks every grid row and turns it into one FinFee with paired account and fee parts,
    ''' inserting new rows and updating others, then tells the parent window and clears the grid.
    ''' Each column is optional: it is copied only when CvtColNameToIdx finds it, so an absent
    ''' column leaves the loaded or cleared value in place.
    ''' </summary>
    Private Sub SaveFeeToDB() '保存数据

        ' One FinFee is reused for all rows, which is why each row starts with either LoadFromDB
        ' or ClearData to drop the previous row's values.
        Dim oFin As New Fennoza.AWFinMain.FinFee
        Dim i As Int32
        Dim bFailed As Boolean = False
        oFin.SetService(G_objService)
        ' With zero rows the loop body never runs, yet the success script and the grid clear below
        ' still happen.
        For i = 0 To CtlGridEdit1.Rows - 1 Step 1
            ' Column 0 holds the row's OrderFeeID. A positive value such as 57 loads fee 57 for
            ' update, while an empty or zero cell starts a fresh record.
            If G_objService.SB_MyVal(CtlGridEdit1.CellData(i, 0)) > 0 Then
                oFin.LoadFromDB(CInt(CtlGridEdit1.CellData(i, 0)))
            Else
                oFin.ClearData()
                oFin.Obj_Acc.OrderBillID = lOBL
                oFin.Obj_Fee.OrderBillID = lOBL
                ' Only fresh records get the request's document links; a loaded fee keeps whatever
                ' links LoadFromDB gave it.
                SubSetAllID(oFin)
            End If
            If CtlGridEdit1.CvtColNameToIdx("FeeObjectNo") >= 0 Then
                oFin.Obj_Acc.FeeObjectNo = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("FeeObjectNo"))
                oFin.Obj_Fee.FeeObjectNo = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("FeeObjectNo"))
            End If
            If CtlGridEdit1.CvtColNameToIdx("FeeTypeNo") >= 0 Then
                oFin.Obj_Acc.FeeTypeNo = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("FeeTypeNo"))
                oFin.Obj_Fee.FeeTypeNo = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("FeeTypeNo"))
            End If
            If CtlGridEdit1.CvtColNameToIdx("AccountType") >= 0 Then
                oFin.Obj_Acc.AccountType = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("AccountType"))
                oFin.Obj_Fee.AccountType = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("AccountType"))
            End If
            If CtlGridEdit1.CvtColNameToIdx("DepartmentNo") >= 0 Then '部门
                oFin.Obj_Fee.DepartmentNo = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("DepartmentNo"))
                oFin.Obj_Acc.DepartmentNo = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("DepartmentNo"))
            End If
            ' The column's presence only gates the assignment; both parts take lCreditDebitType
            ' instead of the cell.
            If CtlGridEdit1.CvtColNameToIdx("CreditDebitType") >= 0 Then
                oFin.Obj_Acc.CreditDebitType = lCreditDebitType
                oFin.Obj_Fee.CreditDebitType = lCreditDebitType '0不,1入账,2出账
            End If
            If CtlGridEdit1.CvtColNameToIdx("CurrencyType") >= 0 Then
                oFin.Obj_Acc.CurrencyType = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("CurrencyType"))
                oFin.Obj_Fee.CurrencyType = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("CurrencyType"))
            End If
            If CtlGridEdit1.CvtColNameToIdx("UnitPrice") >= 0 Then
                oFin.Obj_Acc.UnitPrice = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("UnitPrice"))
                oFin.Obj_Fee.UnitPrice = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("UnitPrice"))
            End If
            If CtlGridEdit1.CvtColNameToIdx("Unit") >= 0 Then
                oFin.Obj_Acc.Unit = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("Unit"))
                oFin.Obj_Fee.Unit = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("Unit"))
            End If
            ' Field names differ between the two parts: the grid total goes to the account's
            ' TotalFeeAmount and the fee's FeeAmount. The same happens below with AccountPayType
            ' to FeePayType and FeeNote to AccountNote.
            If CtlGridEdit1.CvtColNameToIdx("TotalFeeAmount") >= 0 Then
                oFin.Obj_Acc.TotalFeeAmount = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TotalFeeAmount"))
                oFin.Obj_Fee.FeeAmount = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TotalFeeAmount"))
            End If
            If CtlGridEdit1.CvtColNameToIdx("TaxRateType") >= 0 Then
                oFin.Obj_Acc.TaxRateType = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TaxRateType"))
                oFin.Obj_Fee.TaxRateType = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TaxRateType"))
            End If
            ' Only the account part has a total tax field; the fee part gets TaxAmount alone.
            If CtlGridEdit1.CvtColNameToIdx("TotalTaxAmount") >= 0 Then
                oFin.Obj_Acc.TotalTaxAmount = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TotalTaxAmount"))
              
            End If
            If CtlGridEdit1.CvtColNameToIdx("TaxAmount") >= 0 Then
                oFin.Obj_Acc.TaxAmount = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TaxAmount"))
                oFin.Obj_Fee.TaxAmount = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TaxAmount"))
            End If
            If CtlGridEdit1.CvtColNameToIdx("AccountPayType") >= 0 Then
                oFin.Obj_Acc.AccountPayType = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("AccountPayType"))
                oFin.Obj_Fee.FeePayType = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("AccountPayType"))
            End If
            If CtlGridEdit1.CvtColNameToIdx("FeeNote") >= 0 Then
                oFin.Obj_Acc.AccountNote = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("FeeNote"))
                oFin.Obj_Fee.FeeNote = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("FeeNote"))
            End If
            ' Records whose account part is not in New status are saved with no amount or field
            ' check, and column 0 is not rewritten. A failed save is logged and noted, and the loop
            ' moves on to the next row.
            If Not oFin.Obj_Acc.ObjStatus = SysObjStatusConstants.New Then
                If oFin.SaveToDBNew() Then
                Else
                    bFailed = True
                    G_objService.Sys_WriteDebug("", oFin.ErrorMessage)
                End If

            Else
                ' New records are stamped with the current time and the logged-in user. Their
                ' department is replaced by the user's own, overriding any DepartmentNo taken from
                ' the grid above.
                oFin.Obj_Acc.MakingDate = Now()
                oFin.Obj_Acc.MakingPersonNo = G_objService.LG_GetParaStr(SysConst.ParameterConstants.UserNo)
                oFin.Obj_Acc.DepartmentNo = G_objService.LG_GetParaStr(SysConst.ParameterConstants.DepartmentNo)
                ' A new row is inserted only when all three hold. An amount of 0, or an empty fee
                ' object or fee type, means the row is silently skipped and column 0 stays as it
                ' was.
                If (oFin.Obj_Acc.TotalFeeAmount <> 0 And Len(oFin.Obj_Acc.FeeObjectNo) > 0 And Len(oFin.Obj_Acc.FeeTypeNo) > 0) Then
                    If oFin.SaveToDBNew() Then
                        ' Writes the new OrderFeeID back into column 0, so the row now reads as an
                        ' existing fee.
                        CtlGridEdit1.CellData(i, 0) = oFin.Obj_Fee.OrderFeeID

                    Else
                        bFailed = True
                        G_objService.Sys_WriteDebug("", oFin.ErrorMessage)
                    End If
                End If
            End If

        Next
        ' Written only when no row failed to save; the parent's G_DialogClose receives 1. A failed
        ' row keeps the dialog open and the grid as it is.
        If Not bFailed Then
            Response.Write("<script>alert('Save Successfully!'); parent.G_DialogClose(1);</script>")

            ' Clears the grid only after every row has been processed and the script has been queued.
            CtlGridEdit1.ClearGridCtl(0)
        Else
            Response.Write("<script>alert('Save Failed!');</script>")
        End If


    End Sub
    ''' <summary>
    ''' Copies links to related documents from the request into the fee part. Each value goes
    ''' through SB_MyVal and is applied only when positive, so a missing, zero or negative parameter
    ''' leaves the field untouched. For example, InvoiceID=12 sets InvoiceID to 12, while
    ''' InvoiceID=0 changes nothing.
    ''' </summary>
    Private Sub SubSetAllID(ByRef oFin As FinFee) 'set All Id
        ' The request's OrderBillID only decides whether to assign; the value written is lOBL, not
        ' the parameter.
        If G_objService.SB_MyVal(CStr(Request.Item("OrderBillID"))) > 0 Then
            oFin.Obj_Acc.OrderBillID = lOBL
            oFin.Obj_Fee.OrderBillID = lOBL
        End If

        If G_objService.SB_MyVal(CStr(Request.Item("ConBillID"))) > 0 Then
            oFin.Obj_Fee.ConBillID = CInt(G_objService.SB_MyVal(CStr(Request.Item("ConBillID"))))
        End If
        If G_objService.SB_MyVal(CStr(Request.Item("FinInterfaceID"))) > 0 Then
            oFin.Obj_Fee.FinInterfaceID = CInt(G_objService.SB_MyVal(CStr(Request.Item("FinInterfaceID"))))
        End If
        If G_objService.SB_MyVal(CStr(Request.Item("InMainID"))) > 0 Then
            oFin.Obj_Fee.InMainID = CInt(G_objService.SB_MyVal(CStr(Request.Item("InMainID"))))
        End If

        If G_objService.SB_MyVal(CStr(Request.Item("InvoiceID"))) > 0 Then
            oFin.Obj_Fee.InvoiceID = CInt(G_objService.SB_MyVal(CStr(Request.Item("InvoiceID"))))
        End If
        If G_objService.SB_MyVal(CStr(Request.Item("OrderProcessID"))) > 0 Then
            oFin.Obj_Fee.OrderProcessID = CInt(G_objService.SB_MyVal(CStr(Request.Item("OrderProcessID"))))
        End If
        If G_objService.SB_MyVal(CStr(Request.Item("OutPreMainID"))) > 0 Then
            oFin.Obj_Fee.OutPreMainID = CInt(G_objService.SB_MyVal(CStr(Request.Item("OutPreMainID"))))
        End If
        If G_objService.SB_MyVal(CStr(Request.Item("OutMainID"))) > 0 Then
            oFin.Obj_Fee.OutMainID = CInt(G_objService.SB_MyVal(CStr(Request.Item("OutMainID"))))
        End If
        ' The CarBillID parameter lands in TrkCarBillID.
        If G_objService.SB_MyVal(CStr(Request.Item("CarBillID"))) > 0 Then
            oFin.Obj_Fee.TrkCarBillID = CInt(G_objService.SB_MyVal(CStr(Request.Item("CarBillID"))))
        End If
        If G_objService.SB_MyVal(CStr(Request.Item("TrkCarDetailID"))) > 0 Then
            oFin.Obj_Fee.TrkCarDetailID = CInt(G_objService.SB_MyVal(CStr(Request.Item("TrkCarDetailID"))))
        End If
        If G_objService.SB_MyVal(CStr(Request.Item("TruckBillID"))) > 0 Then
            oFin.Obj_Fee.TruckBillID = CInt(G_objService.SB_MyVal(CStr(Request.Item("TruckBillID"))))
        End If
        If G_objService.SB_MyVal(CStr(Request.Item("VoucherID"))) > 0 Then
            oFin.Obj_Fee.VoucherID = CInt(G_objService.SB_MyVal(CStr(Request.Item("VoucherID"))))
        End If
        ' Repeats the FinInterfaceID step above from the same source, so it writes the same value
        ' again.
        If G_objService.SB_MyVal(CStr(Request.Item("FinInterfaceID"))) > 0 Then
            oFin.Obj_Fee.FinInterfaceID = CInt(G_objService.SB_MyVal(CStr(Request.Item("FinInterfaceID"))))
        End If

        If G_objService.SB_MyVal(CStr(Request.Item("Out1ID"))) > 0 Then
            oFin.Obj_Fee.Out1ID = CInt(G_objService.SB_MyVal(CStr(Request.Item("Out1ID"))))
        End If
        If G_objService.SB_MyVal(CStr(Request.Item("Out2ID"))) > 0 Then
            oFin.Obj_Fee.Out2ID = CInt(G_objService.SB_MyVal(CStr(Request.Item("Out2ID"))))
        End If
        If G_objService.SB_MyVal(CStr(Request.Item("Out3ID"))) > 0 Then
            oFin.Obj_Fee.Out3ID = CInt(G_objService.SB_MyVal(CStr(Request.Item("Out3ID"))))
        End If
        If G_objService.SB_MyVal(CStr(Request.Item("Out4ID"))) > 0 Then
            oFin.Obj_Fee.Out4ID = CInt(G_objService.SB_MyVal(CStr(Request.Item("Out4ID"))))
        End If
        If G_objService.SB_MyVal(CStr(Request.Item("Out5ID"))) > 0 Then
            oFin.Obj_Fee.Out5ID = CInt(G_objService.SB_MyVal(CStr(Request.Item("Out5ID"))))
        End If
        ' Besides document IDs, the request can also set the fee's UnitType.
        If G_objService.SB_MyVal(CStr(Request.Item("UnitType"))) > 0 Then
            oFin.Obj_Fee.UnitType = CInt(G_objService.SB_MyVal(CStr(Request.Item("UnitType"))))
        End If

    End Sub
End Class
