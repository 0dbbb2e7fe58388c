' Adds fee lines to an order bill from a reusable fee group, or edits lines already on it. Load
' reads the order bill ID and credit/debit type from the request and limits the fee-group picker
' to the order's customer. When a different group is chosen, Load refills the grid with that
' group's priced items. Save walks every grid row: it reloads a row by the ID in column 0, or
' starts a new record linked to the order and to any IDs in the query string, then copies the
' grid's columns into it and saves it. Any row failure sets a flag, and that flag decides which
' alert script is written and whether lOK becomes 1.
Imports CalvoBex
Imports System.Data.SqlClient
Imports Fennoza.AWFinMain.FunMakeFee
Imports Fennoza.LanleTec
Imports DorneZo
Imports Fennoza.AWFinMain
Imports Fennoza.AWSysPrevlige

Partial Public Class FMSHBLFeeQuickGroup
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Parsed from the OrderBillID request value. Below 1 the page locks itself, and new fee
    ''' records are linked to this ID.
    ''' </summary>
    Public lOrderBillID As Integer
    Public strFeeGroupNo As String
    Public strCustomerNo As String
    ''' <summary>
    ''' Becomes 1 only after a save in which no row failed, and stays 0 otherwise.
    ''' </summary>
    Public lOK As Integer = 0

    ''' <summary>
    ''' Taken from the CreditDebitType request value. It is written into every loaded row, and
    ''' SaveFeeToDB turns 0 into 0 and any other value, such as 2, into 1.
    ''' </summary>
    Public Otype As Integer

    Dim oMakeFee As New FunMakeFee
    Public omte As New MTEmployee

    Protected oHBL As New SvcCBPartBill

    Public oFinFee As New FinFee
    ''' <summary>
    ''' Set by SaveFeeToDB when any row's save fails.
    ''' </summary>
    Private bSaveFailed As Boolean

    Public Sub New()
        ' Load is wired in the constructor rather than with a Handles clause, so Page_Load runs on
        ' every request, postbacks included.
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oMakeFee.SetService(G_objService)
        lOrderBillID = CInt(G_objService.SB_MyVal(Request("OrderBillID")))
        Otype = CInt(G_objService.SB_MyVal(Request("CreditDebitType")))
        ' An ID below 1 locks the picker, disables save, sets the error text and returns before
        ' the customer query and grid loading run.
        If lOrderBillID < 1 Then
            mtFeeGroupNo.Locked = True
            BtnSave.Disabled = True
            m_strErrorMsg = "参数OrderBillID不能为空!"
            Exit Sub
        End If
        ' Finds the customer through the order bill's OrderCustomerID. lOrderBillID is an Integer,
        ' so only digits are concatenated into the SQL.
        Dim rs As ADODB.Recordset = G_objService.DB_ExecSelectSQL("Select CustomerNo From SvcOrderBill,SvcOrderCustomer Where SvcOrderBill.OrderCustomerID=SvcOrderCustomer.OrderCustomerID And SvcOrderBill.OrderBillID=" & lOrderBillID, False)
        If Not rs.EOF Then
            strCustomerNo = G_objService.SB_MyTrim(rs.Fields(0).Value)
            ' Offers only this customer's groups plus groups with an empty CustomerNo. Single
            ' quotes are doubled to keep the value inside the literal. With no matching row, the
            ' filter is left unchanged.
            mtFeeGroupNo.AttSQL = " And (CustomerNo='" & Replace(strCustomerNo, "'", "''") & "' Or CustomerNo='')"
        End If
        strFeeGroupNo = mtFeeGroupNo.Value
        ' ViewState remembers the last group loaded. The grid is rebuilt only when the picker
        ' value differs, so a postback with the same group, such as Save, keeps the user's edits.
        If strFeeGroupNo.Length > 0 And ViewState("FeeGroupNo") <> strFeeGroupNo Then
            '重新载入费用组
            CtlGridEdit1.ClearGridCtl(0)
            ' Fills oMakeFee.PriceFeeItems with the group's items, priced for this order bill.
            oMakeFee.LoadFromFeeGroup(strFeeGroupNo, 0, lOrderBillID, 1)
            ' Grid row i matches item i because the grid was cleared just above. CreditDebitType
            ' comes from the request, not from the item.
            For i As Integer = 0 To oMakeFee.PriceFeeItems.Count - 1
                CtlGridEdit1.AddRow()
                CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("FeeTypeNo")) = oMakeFee.PriceFeeItems(i).FeeTypeNo
                CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("FeeObjectNo")) = oMakeFee.PriceFeeItems(i).FeeObjectNo
                CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("CreditDebitType")) = Otype
                CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("AccountType")) = oMakeFee.PriceFeeItems(i).AccountType
                CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("CurrencyType")) = oMakeFee.PriceFeeItems(i).CurrencyType
                CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("Unit")) = oMakeFee.PriceFeeItems(i).Unit
                CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("UnitPrice")) = oMakeFee.PriceFeeItems(i).UnitPrice
                CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("FeeAmount")) = oMakeFee.PriceFeeItems(i).FeeAmount
                CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TaxAmount")) = oMakeFee.PriceFeeItems(i).TaxAmount
                CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("FeeNote")) = oMakeFee.PriceFeeItems(i).FeeNote
            Next
            ViewState("FeeGroupNo") = strFeeGroupNo
        End If
        ' The first request shows five blank rows for manual entry. Blank rows are skipped on save
        ' by the check before inserting.
        If Not IsPostBack Then CtlGridEdit1.NewRowCount = 5
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
    End Sub

    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick


        SaveFeeToDB()

        ' bSaveFailed is never cleared within the request, so one failed row keeps lOK at 0.
        If Not bSaveFailed Then lOK = 1


    End Sub
    ''' <summary>
    ''' Saves each grid row as a FinFee, which carries paired account (Obj_Acc) and fee (Obj_Fee)
    ''' objects. Most columns are copied into both.
    ''' </summary>
    Private Sub SaveFeeToDB()
        ' A single FinFee is reused for every row. Each iteration resets it first with LoadFromDB
        ' or ClearData, so no values carry over between rows.
        Dim oFin As New FinFee
        Dim bSelectCharge As Boolean


        oFin.SetService(G_objService)



        For iNo = 0 To CtlGridEdit1.Rows - 1


            ' Column 0 holds the saved OrderFeeID. A positive value means the row already exists
            ' and is edited in place.
            bSelectCharge = G_objService.SB_MyVal(CtlGridEdit1.CellData(iNo, 0)) > 0


            If bSelectCharge = True Then
                oFin.LoadFromDB(CtlGridEdit1.CellData(iNo, 0))
            Else
                oFin.ClearData()
                oFin.Obj_Acc.OrderBillID = lOrderBillID
                oFin.Obj_Fee.OrderBillID = lOrderBillID
                ' Only new records receive the link IDs from the query string. Existing records
                ' keep the links they were loaded with.
                SubSetAllID(oFin)

            End If
            '----------------------------------------------------------------------fee
            If CtlGridEdit1.CvtColNameToIdx("FeeObjectNo") >= 0 Then
                oFin.Obj_Acc.FeeObjectNo = CtlGridEdit1.CellData(iNo, CtlGridEdit1.CvtColNameToIdx("FeeObjectNo"))
                oFin.Obj_Fee.FeeObjectNo = CtlGridEdit1.CellData(iNo, CtlGridEdit1.CvtColNameToIdx("FeeObjectNo"))
            End If

            If CtlGridEdit1.CvtColNameToIdx("FeeTypeNo") >= 0 Then
                oFin.Obj_Acc.FeeTypeNo = CtlGridEdit1.CellData(iNo, CtlGridEdit1.CvtColNameToIdx("FeeTypeNo"))
                oFin.Obj_Fee.FeeTypeNo = CtlGridEdit1.CellData(iNo, CtlGridEdit1.CvtColNameToIdx("FeeTypeNo"))
            End If
            If CtlGridEdit1.CvtColNameToIdx("UnitPrice") >= 0 Then
                oFin.Obj_Acc.UnitPrice = CtlGridEdit1.CellData(iNo, CtlGridEdit1.CvtColNameToIdx("UnitPrice"))
                oFin.Obj_Fee.UnitPrice = CtlGridEdit1.CellData(iNo, CtlGridEdit1.CvtColNameToIdx("UnitPrice"))
            End If
            If CtlGridEdit1.CvtColNameToIdx("Unit") >= 0 Then
                oFin.Obj_Acc.Unit = CtlGridEdit1.CellData(iNo, CtlGridEdit1.CvtColNameToIdx("Unit"))
                oFin.Obj_Fee.Unit = CtlGridEdit1.CellData(iNo, CtlGridEdit1.CvtColNameToIdx("Unit"))
            End If
            If CtlGridEdit1.CvtColNameToIdx("FeeAmount") >= 0 Then
                ' The grid's FeeAmount becomes TotalFeeAmount on the account side and FeeAmount on
                ' the fee side.
                oFin.Obj_Acc.TotalFeeAmount = CtlGridEdit1.CellData(iNo, CtlGridEdit1.CvtColNameToIdx("FeeAmount"))
                oFin.Obj_Fee.FeeAmount = CtlGridEdit1.CellData(iNo, CtlGridEdit1.CvtColNameToIdx("FeeAmount"))
            End If
            If CtlGridEdit1.CvtColNameToIdx("CurrencyType") >= 0 Then
                oFin.Obj_Acc.CurrencyType = CtlGridEdit1.CellData(iNo, CtlGridEdit1.CvtColNameToIdx("CurrencyType"))
                oFin.Obj_Fee.CurrencyType = CtlGridEdit1.CellData(iNo, CtlGridEdit1.CvtColNameToIdx("CurrencyType"))
            End If
            If CtlGridEdit1.CvtColNameToIdx("ExternalAuthority") >= 0 Then
                oFinFee.Obj_Acc.ExternalAuthority = CtlGridEdit1.CellData(iNo, CtlGridEdit1.CvtColNameToIdx("ExternalAuthority"))
            End If



            ' The type is forced from the request for every row and overrides any loaded value.
            ' For example, Otype 3 stores 1.
            If Otype = 0 Then
                oFin.Obj_Acc.CreditDebitType = 0
                oFin.Obj_Fee.CreditDebitType = 0
            Else
                oFin.Obj_Acc.CreditDebitType = 1
                oFin.Obj_Fee.CreditDebitType = 1
            End If



            If CtlGridEdit1.CvtColNameToIdx("AccountType") >= 0 Then
                oFin.Obj_Acc.AccountType = CtlGridEdit1.CellData(iNo, CtlGridEdit1.CvtColNameToIdx("AccountType"))
                oFin.Obj_Fee.AccountType = CtlGridEdit1.CellData(iNo, CtlGridEdit1.CvtColNameToIdx("AccountType"))
            End If
            If CtlGridEdit1.CvtColNameToIdx("FeeNote") >= 0 Then
                oFin.Obj_Acc.AccountNote = CtlGridEdit1.CellData(iNo, CtlGridEdit1.CvtColNameToIdx("FeeNote"))
                oFin.Obj_Fee.FeeNote = CtlGridEdit1.CellData(iNo, CtlGridEdit1.CvtColNameToIdx("FeeNote"))
            End If
            If CtlGridEdit1.CvtColNameToIdx("FeePayType") >= 0 Then
                oFin.Obj_Fee.FeePayType = CtlGridEdit1.CellData(iNo, CtlGridEdit1.CvtColNameToIdx("FeePayType"))
            End If
            If CtlGridEdit1.CvtColNameToIdx("ClassNo") >= 0 Then
                oFin.Obj_Fee.ClassNo = CtlGridEdit1.CellData(iNo, CtlGridEdit1.CvtColNameToIdx("ClassNo"))
            End If

            ' TaxAmount, UnitType, ExchangeRate, InnerFeeType and Costcenter are copied to the
            ' account object only.
            If CtlGridEdit1.CvtColNameToIdx("TaxAmount") >= 0 Then
                oFin.Obj_Acc.TaxAmount = CtlGridEdit1.CellData(iNo, CtlGridEdit1.CvtColNameToIdx("TaxAmount"))
            End If
            If CtlGridEdit1.CvtColNameToIdx("UnitType") >= 0 Then
                oFin.Obj_Acc.UnitType = CtlGridEdit1.CellData(iNo, CtlGridEdit1.CvtColNameToIdx("UnitType"))
            End If

            If CtlGridEdit1.CvtColNameToIdx("ExchangeRate") >= 0 Then
                oFin.Obj_Acc.ExchangeRate = CtlGridEdit1.CellData(iNo, CtlGridEdit1.CvtColNameToIdx("ExchangeRate"))
            End If
            If CtlGridEdit1.CvtColNameToIdx("InnerFeeType") >= 0 Then
                oFin.Obj_Acc.InnerFeeType = CtlGridEdit1.CellData(iNo, CtlGridEdit1.CvtColNameToIdx("InnerFeeType"))
            End If
            If CtlGridEdit1.CvtColNameToIdx("Costcenter") >= 0 Then
                oFin.Obj_Acc.Costcenter = CtlGridEdit1.CellData(iNo, CtlGridEdit1.CvtColNameToIdx("Costcenter"))
            End If
            If CtlGridEdit1.CvtColNameToIdx("ExternalAuthority") >= 0 Then
                oFin.Obj_Acc.ExternalAuthority = CtlGridEdit1.CellData(iNo, CtlGridEdit1.CvtColNameToIdx("ExternalAuthority"))
            End If
            '----------------------------------------------------------------------------------------
            '----------------------------------------------------------------------------------------

            If oFin.Obj_Acc.ObjStatus <> CalvoBex.SysConst.SysObjStatusConstants.SysObjNew Then '更新记录
                ' Existing records are saved without the amount and field checks that new records
                ' must pass.
                If oFin.SaveToDB Then

                Else
                    bSaveFailed = True
                End If

            Else
                ' New records are stamped with the current time and with the employee and
                ' department taken from system parameters.
                oFin.Obj_Acc.MakingDate = Now
                oFin.Obj_Acc.MakingPersonNo = G_objService.LG_GetParaStr(SvcCBParaBase.eSvcSysParaBase.ChangeEmployee_EmployeeID)
                oFin.Obj_Acc.DepartmentNo = G_objService.LG_GetParaStr(SvcCBParaBase.eSvcSysParaBase.ChangeEmployee_DepartMentNo)
                ' A new row is inserted only if its amount is nonzero and its fee object, fee type
                ' and cost center are filled. A row with amount 0 or no cost center is skipped
                ' silently and does not count as a failure.
                If oFin.Obj_Acc.TotalFeeAmount <> 0 And Len(oFin.Obj_Acc.FeeObjectNo) > 0 And Len(oFin.Obj_Acc.FeeTypeNo) > 0 And Len(oFin.Obj_Acc.Costcenter) > 0 Then
                    G_objService.Sys_WriteDebug("ggg", oFin.Obj_Acc.ExternalAuthority)
                    If oFin.SaveToDB Then
                        ' Writes the new OrderFeeID back into column 0, so saving the same grid
                        ' again updates this record instead of inserting a duplicate.
                        CtlGridEdit1.CellData(iNo, 0) = oFin.Obj_Fee.OrderFeeID
                    Else
                        bSaveFailed = True
                    End If
                End If


            End If

        Next

        ' On success the script closes the parent dialog with result 1 and the grid is cleared. On
        ' failure the grid keeps its rows and IDs so they can be saved again.
        If bSaveFailed Then
            Response.Write("<script>alert('Save failed!');</script>")
        Else
            Response.Write("<script>alert('Save Successfully!'); parent.G_DialogClose(1);</script>")


            CtlGridEdit1.ClearGridCtl(0)
        End If

    End Sub


    ''' <summary>
    ''' Copies each positive link ID from the query string onto a new record. A zero or absent value
    ''' leaves the field as ClearData set it. HBillID goes to both objects, and the other IDs go to
    ''' the fee object only.
    ''' </summary>
    Private Sub SubSetAllID(ByRef oFin As FinFee)
        If G_objService.SB_MyVal(Request("HBillID")) > 0 Then
            oFin.Obj_Acc.HBillID = G_objService.SB_MyVal(Request("HBillID"))
            oFin.Obj_Fee.HBillID = G_objService.SB_MyVal(Request("HBillID"))
        End If
        If G_objService.SB_MyVal(Request("ConBillID")) > 0 Then
            oFin.Obj_Fee.ConBillID = G_objService.SB_MyVal(Request("ConBillID"))
        End If
        If G_objService.SB_MyVal(Request("FinInterfaceID")) > 0 Then
            oFin.Obj_Fee.FinInterfaceID = G_objService.SB_MyVal(Request("FinInterfaceID"))
        End If
        If G_objService.SB_MyVal(Request("InMainID")) > 0 Then
            oFin.Obj_Fee.InMainID = G_objService.SB_MyVal(Request("InMainID"))
        End If
        If G_objService.SB_MyVal(Request("InvoiceID")) > 0 Then
            oFin.Obj_Fee.InvoiceID = G_objService.SB_MyVal(Request("InvoiceID"))
        End If
        If G_objService.SB_MyVal(Request("OrderProcessID")) > 0 Then
            oFin.Obj_Fee.OrderProcessID = G_objService.SB_MyVal(Request("OrderProcessID"))
        End If
        If G_objService.SB_MyVal(Request("OutPreMainID")) > 0 Then
            oFin.Obj_Fee.OutPreMainID = G_objService.SB_MyVal(Request("OutPreMainID"))
        End If
        If G_objService.SB_MyVal(Request("OutMainID")) > 0 Then
            oFin.Obj_Fee.OutMainID = G_objService.SB_MyVal(Request("OutMainID"))
        End If
        If G_objService.SB_MyVal(Request("TrkCarBillID")) > 0 Then
            oFin.Obj_Fee.TrkCarBillID = G_objService.SB_MyVal(Request("TrkCarBillID"))
        End If
        If G_objService.SB_MyVal(Request("TrkCarDetailID")) > 0 Then
            oFin.Obj_Fee.TrkCarDetailID = G_objService.SB_MyVal(Request("TrkCarDetailID"))
        End If
        If G_objService.SB_MyVal(Request("TruckBillID")) > 0 Then
            oFin.Obj_Fee.TruckBillID = G_objService.SB_MyVal(Request("TruckBillID"))
        End If
        If G_objService.SB_MyVal(Request("VoucherID")) > 0 Then
            oFin.Obj_Fee.VoucherID = G_objService.SB_MyVal(Request("VoucherID"))
        End If
        If G_objService.SB_MyVal(Request("FinInterfaceID")) > 0 Then
            oFin.Obj_Fee.FinInterfaceID = G_objService.SB_MyVal(Request("FinInterfaceID"))
        End If
        If G_objService.SB_MyVal(Request("Out1ID")) > 0 Then
            oFin.Obj_Fee.Out1ID = G_objService.SB_MyVal(Request("Out1ID"))
        End If
        If G_objService.SB_MyVal(Request("Out2ID")) > 0 Then
            oFin.Obj_Fee.Out2ID = G_objService.SB_MyVal(Request("Out2ID"))
        End If
        If G_objService.SB_MyVal(Request("Out3ID")) > 0 Then
            oFin.Obj_Fee.Out3ID = G_objService.SB_MyVal(Request("Out3ID"))
        End If
        If G_objService.SB_MyVal(Request("Out4ID")) > 0 Then
            oFin.Obj_Fee.Out4ID = G_objService.SB_MyVal(Request("Out4ID"))
        End If
        If G_objService.SB_MyVal(Request("Out5ID")) > 0 Then
            oFin.Obj_Fee.Out5ID = G_objService.SB_MyVal(Request("Out5ID"))
        End If

        ' The request's UnitType goes to the fee object, while the grid's UnitType column goes to
        ' the account object.
        If G_objService.SB_MyVal(Request("UnitType")) > 0 Then
            oFin.Obj_Fee.UnitType = G_objService.SB_MyVal(Request("UnitType"))
        End If

    End Sub
End Class
