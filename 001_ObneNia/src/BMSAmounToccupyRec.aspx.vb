Imports System
Imports System.Data
Imports System.Data.DataSetExtensions
Imports System.Data.OleDb
Imports System.DBNull
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports CalvoBex.DataCom
Imports Fennoza.AWSysInterface
Imports Fennoza.AWFinMain
Imports Fennoza.DorneZo

Partial Public Class BMSAmounToccupyRec
    Inherits WelraVio.SysPageBase

    Public strBankcash As String
    Protected bancash As New FinBankCash
    Protected oinv As New SvcInvoice
    Public strKeyIDs As String = ""
    Public lKey As Integer
    Public lISZY As Integer
    Public eorr As String = ""
    Public BankCurrencys As String = ""
    Public lok As Integer = 0
    Public lback As Integer = 0

    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    Private Sub BtnOccmouy_ServerClick(sender As Object, e As EventArgs) Handles BtnOccmouy.ServerClick
        ' The receipt key comes from the BankcashIDs request value, passed through SB_MyVal and
        ' then CInt, so it is always an integer when it reaches the SQL below.
        lKey = CInt(G_objService.SB_MyVal(Request("BankcashIDs")))
        bancash.SetService(G_objService)
        ' Looks up the current user's pending detail row for this receipt, meaning one with no
        ' voucher yet (voucherID <= 0); the user number has its single quotes doubled before it is
        ' placed inside the SQL literal.
        Dim SQlbanksumm As String = "select  * from FinBankCashDtl WHERE voucherID <=0 and makingPersonNo ='" & Replace(G_objService.LG_GetParaStr(101), "'", "''") & "' and bankcashID=" & CStr(lKey)
        Dim dtISbankcashs As DataTable = G_objService.DB_ExecSelectSQLTable(SQlbanksumm, False)

        If dtISbankcashs IsNot Nothing Then
            If dtISbankcashs.Rows.Count > 0 Then
                ' Only the first matching row is changed, and its fee amount is replaced rather
                ' than added to: a row holding 300 with 500 entered ends up holding 500.
                Dim sqlup As String = " Update FinBankCashDtl set feeamount=" & CStr(nmZYJE.Value) & "  where BankCashDtlID=" & dtISbankcashs.Rows(0)("BankCashDtlID").ToString
                G_objService.DB_ExecUpdateSQL(sqlup, False)
            Else
                ' The user has no pending row on this receipt yet, so a new detail row is saved
                ' holding the entered amount, the user and the current time.
                Dim Fincash As New FinBankCashDtl
                Fincash.SetService(G_objService)
                Fincash.ClearData(False)
                Fincash.MakingDate = Now()
                Fincash.MakingPersonNo = G_objService.LG_GetParaStr(101)
                Fincash.FeeAmount = nmZYJE.Value
                Fincash.BankCashID = lKey
                Fincash.SaveToDB()
            End If
        Else
            ' A Nothing table means the lookup itself failed, so the handler stops before any
            ' balance is recalculated.
            Response.Write("<script>alert('请注意:未占用明细查询错误，请联系管理员！');</script>")
            Exit Sub
        End If
        Dim FinBank As New FinBank
        FinBank.SetService(G_objService)
        ' The result of ChangeOccany picks the branch: True reloads the receipt and shows fresh
        ' balances, while False clears the input and asks the user to re-enter an amount within
        ' the remaining balance.
        If FinBank.ChangeOccany(lKey) = True Then
            If bancash.LoadFromDB(lKey) = True Then
                ' Available is the bank amount less OverFeeAmount, and remaining is available less
                ' OccupyAmount, each rounded to two decimals through Format; for example 1000 less
                ' 50 gives 950 available, and with 300 occupied the remaining is 650.
                nmKYYE.Value = CDbl(Format(bancash.BankAmount - bancash.OverFeeAmount, "0.00"))
                nmSYJE.Value = CDbl(Format(bancash.BankAmount - bancash.OverFeeAmount - bancash.OccupyAmount, "0.00"))
                ctLockFeeFlag.Value = 1
                lISZY = 1
            Else
                Response.Write("<script>alert('流水单加载失败，请截图联系管理员！');</script>")
            End If

        Else
            ' This branch does not call LoadFromDB, so the balances come from whatever bancash
            ' already holds in this request.
            nmKYYE.Value = CDbl(Format(bancash.BankAmount - bancash.OverFeeAmount, "0.00"))
            nmSYJE.Value = CDbl(Format(bancash.BankAmount - bancash.OverFeeAmount - bancash.OccupyAmount, "0.00"))
            ctLockFeeFlag.Value = 0
            nmZYJE.Value = 0
            Response.Write("<script>alert('请注意,可能存在多人占用银行流水单，你输入的金额已经超过最大可用金额，请根据剩余金额重新输入占用金额！');</script>")
        End If


    End Sub

    Private Sub BtnunOccmouy_ServerClick(sender As Object, e As EventArgs) Handles BtnUnOccmouy.ServerClick
        lKey = CInt(G_objService.SB_MyVal(Request("BankcashIDs")))
        bancash.SetService(G_objService)
        Dim SQlbanksumm As String = "select  * from FinBankCashDtl WHERE voucherID <=0 and makingPersonNo ='" & Replace(G_objService.LG_GetParaStr(101), "'", "''") & "' and bankcashID=" & CStr(lKey)
        Dim dtISbankcashs As DataTable = G_objService.DB_ExecSelectSQLTable(SQlbanksumm, False)

        If dtISbankcashs IsNot Nothing Then
            If dtISbankcashs.Rows.Count > 0 Then
                ' A release sets the fee amount to 0 instead of deleting the row, so a later
                ' reservation finds this row and takes the update path.
                Dim sqlup As String = " Update FinBankCashDtl set feeamount=0 where BankCashDtlID=" & dtISbankcashs.Rows(0)("BankCashDtlID").ToString
                G_objService.DB_ExecUpdateSQL(sqlup, False)
            Else

                ' When the user has no pending row there is nothing to release, so the handler
                ' returns without a message and lback stays 0.
                Exit Sub
            End If
           
        Else
            Response.Write("<script>alert('请注意:未占用明细查询错误，请联系管理员！');</script>")
            Exit Sub
        End If
        Dim FinBank As New FinBank
        FinBank.SetService(G_objService)
        If FinBank.ChangeOccany(lKey) = True Then
            If bancash.LoadFromDB(lKey) = True Then
                ' Unlike the reservation handler, these balances are assigned without two-decimal
                ' rounding.
                nmKYYE.Value = bancash.BankAmount - bancash.OverFeeAmount
                nmSYJE.Value = bancash.BankAmount - bancash.OverFeeAmount - bancash.OccupyAmount
                nmZYJE.Value = 0

                ctLockFeeFlag.Value = 1
                lISZY = 1
            Else
                Response.Write("<script>alert('流水单加载失败，请截图联系管理员！');</script>")
                Exit Sub
            End If

        Else
            nmKYYE.Value = bancash.BankAmount - bancash.OverFeeAmount
            nmSYJE.Value = bancash.BankAmount - bancash.OverFeeAmount - bancash.OccupyAmount
            ctLockFeeFlag.Value = 0
            nmZYJE.Value = 0
            Response.Write("<script>alert('请注意,可能存在多人占用银行流水单，你输入的金额已经超过最大可用金额，请根据剩余金额重新输入占用金额！');</script>")
            Exit Sub
        End If
        ' lback becomes 1 only when the release, the ChangeOccany call and the reload have all
        ' succeeded, because every failure path exits earlier.
        lback = 1

    End Sub
End Class
