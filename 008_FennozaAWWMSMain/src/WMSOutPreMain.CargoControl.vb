' Checks whether a customer's stock can cover a requested outbound quantity. Available pallet
' stock is summed per four-character material class from confirmed inbound records, and the paid
' fee amount and the customer's sales rate are read. The method returns True only when the total
' available stock minus the sales rate is at least the requested quantity divided by 1000. All
' three queries build SQL text from the escaped customer number and read results through
' G_objService.
Partial Public Class WMSOutPreMain
    Inherits CalvoBex.SysBaseCargo
    Public Function SubMakeCargoControlByCustomer(ByVal strCustomerNo As String,
ByVal cOutQty As Decimal) As Boolean

        '根据出库数量库存量表.库存数量是否大等于出库数量
        Dim cInvCount As Decimal = 0
        Dim cSumCount As Decimal = 0
        Dim cOpeCount As Decimal = 0
        Dim strGoodClass As String = ""
        Dim results As ADODB.Recordset
        Dim strSql As String = ""
        ' Single quotes are doubled so the customer number can sit inside the SQL string literals
        ' of all three queries.
        Dim strCustNoSql As String = Replace(strCustomerNo, "'", "''")

        Dim cSingleCount As Decimal = 0, cPaySumCount As Decimal = 0

        '获取库存数量.通过客户号关联库存数量表和入库单表查询在库存的所有大类品项
        strSql = "select sum(PalletInCount-AllocateQty)/1000 as 'KPQty',LEFT(MTMaterial.FatherNo,4) as 'FatherNo'"
        strSql = strSql & " from WMSPalletDtl,WMSInItem,WMSInMain,MTMaterial,MTMatType,SvcOrderBill "
        strSql = strSql & " where WMSPalletDtl.InItemID=WMSInItem.InItemID "
        strSql = strSql & " and WMSInItem.InMainID=WMSInMain.InMainID and WMSInMain.OrderBillID=SvcOrderBill.OrderBillID and WMSInItem.InItemCargoNo=MTMaterial.MaterialNo "
        strSql = strSql & " and MTMaterial.FatherNo*=MTMatType.MatTypeNo and WMSInMain.WMSInnerType=10 and WMSInMain.ConfirmFlag=1"
        strSql = strSql & " and PalletInCount-AllocateQty>0 and SvcOrderBill.SectionNo='016' and InCustomerNo='" & strCustNoSql & "'"
        strSql = strSql & " group by LEFT(MTMaterial.FatherNo,4)"
        strSql = strSql & " order by FatherNo"
        results = G_objService.DB_ExecSelectSQL(strSql, False)

        ' The cursor is moved by hand, and both branches call MoveNext, so each row is read once.
        For i As Integer = 0 To results.RecordCount - 1
            cInvCount = G_objService.SB_MyVal(results.Fields("KPQty").Value) '可配数量
            strGoodClass = G_objService.SB_MyTrim(results.Fields("FatherNo").Value)  '大类品项
            ' This runs before the class check, so rows with an empty class still add to the total
            ' that decides the result.
            cSumCount = cSumCount + cInvCount '叠加当前大类的可配数量
            If strGoodClass.Length > 0 Then
                '根据大类品项查询含量
                Dim cSubCount As Decimal = 0
                Dim strSubSql As String = "select MatAmount from MTMatType where LargeClassFlag=0 and MatTypeNo='" & Replace(strGoodClass, "'", "''") & "'"
                Dim subResults As ADODB.Recordset = G_objService.DB_ExecSelectSQL(strSubSql, False)
                ' When the class has no type row, its content stays 0.
                If subResults.EOF = False Then
                    cSubCount = G_objService.SB_MyVal(subResults.Fields("MatAmount").Value) '大类品项对应含量
                End If

                cOpeCount = cInvCount * cSubCount '大类品项库存数量*大类品项对应含量
                cPaySumCount = cPaySumCount + cOpeCount '计算出所有大类对应含量的总量
            Else
                results.MoveNext()
                Continue For
            End If
            results.MoveNext()
        Next

        '获取已付款的客户需求量
        strSql = "select isnull(sum(SvcAccount.TotalFeeAmount-SvcAccount.OverFeeAmount),0) as 'TotalFeeAmount'"
        strSql = strSql & " from SvcAccount,SvcOrderBill,SvcInvoice where SvcAccount.OrderBillID=svcorderbill.OrderBillID and SvcAccount.InvoID=SvcInvoice.InvoiceID "
        strSql = strSql & " and SvcAccount.InnerType=200 and SvcInvoice.InvoiceID>0 and SvcInvoice.OrderBillID=-1 and SvcInvoice.ReceiveFlag>0 and svcorderbill.SectionNo='016' and FeeObjectNo='" & strCustNoSql & "'"
        results = G_objService.DB_ExecSelectSQL(strSql, False)

        If results.EOF = False Then
            cSingleCount = G_objService.SB_MyVal(results.Fields("TotalFeeAmount").Value)
        End If


        '获取客户系数
        strSql = "select SalesRate from MTObject where ObjectNo='" & strCustNoSql & "'"


        Dim cSaleRate As Decimal = 0
        results = G_objService.DB_ExecSelectSQL(strSql, False)
        ' A customer with no MTObject row keeps a rate of 0.
        If results.EOF = False Then
            cSaleRate = G_objService.SB_MyVal(results.Fields("SalesRate").Value)
        End If

        '当前款箱数量除1000得到包数再参与比较
        cOutQty = cOutQty / 1000
        ' For example, a stock total of 12, a rate of 2 and a request of 9000 (9 after scaling)
        ' give 12-2-9=1, which returns True. A request of 11000 gives -1, which returns False.
        If G_objService.SB_MyVal(cSumCount - cSaleRate - cOutQty) >= 0 Then
            Return (True)
        Else
            Return (False)
        End If
    End Function
End Class
