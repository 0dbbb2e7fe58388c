''' <summary>
''' 费用分摊
''' </summary>
''' <remarks></remarks>
Public Class FeeShared
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' 订单费用分摊
    ''' </summary>
    ''' <param name="lMyOrderBillID"></param>
    ''' <param name="oList"></param>
    ''' <param name="strMyErrMsg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function OrderBillCostShared(ByVal lMyOrderBillID As Integer, ByRef oList As List(Of SvcShared), Optional ByRef strMyErrMsg As String = "") As Boolean
        ' The caller's list is replaced at once, so it comes back new and possibly partly filled
        ' even when False is returned.
        oList = New List(Of SvcShared)
        Dim strSql As String = ""
        strSql += " select SvcHBill.HBillID,SvcHBill.MasterCode,SvcHBill.PreQty,SvcHBill.PreWT,SvcHBill.PreVol,SvcHBill.PreFeeWeightCount "
        ' Each SvcHBill row of the order becomes one SvcShared item.
        strSql += " from SvcHBill  where SvcHBill.OrderBillID=" & lMyOrderBillID
        Dim oDt As DataTable = G_objService.DB_ExecSelectSQLTable(strSql, False)
        If oDt IsNot Nothing Then
            For Each drR As DataRow In oDt.Rows
                ' Convert.ToInt32 and Convert.ToDecimal throw on DBNull, so a null quantity,
                ' weight, volume or fee weight aborts the method with an exception.
                oList.Add(New SvcShared With {.HBillID = Convert.ToInt32(drR("HBillID")), .Quantity = Convert.ToInt32(drR("PreQty")), .Volumn = Convert.ToDecimal(drR("PreVol")), _
                                               .Weight = Convert.ToDecimal(drR("PreWT")), .FeeWeight = Convert.ToDecimal(drR("PreFeeWeightCount")), .Code = drR("MasterCode").ToString()})

            Next
        End If
        ' The fee-weight total is the divisor for every rate; zero, including the case of no rows,
        ' returns False with a message.
        Dim dFeeWeightSum As Decimal = oList.AsEnumerable.Sum(Function(x) x.FeeWeight)
        If dFeeWeightSum = 0 Then
            strMyErrMsg = "合计计费重量为0,不能根据计费重量进行分摊"
            Return False
        End If

        For Each Item As SvcShared In oList
            Dim index As Integer = oList.IndexOf(Item)
            ' Each rate is rounded to four places; fee weights 1, 1 and 1 give 0.3333 each,
            ' summing to 0.9999.
            oList.Item(index).SharedRate = Math.Round(Item.FeeWeight / dFeeWeightSum, 4)
        Next
        Dim dRateSum As Decimal = oList.AsEnumerable.Sum(Function(x) x.SharedRate)
        ' The rounding remainder goes to the item with the largest rate so the rates total exactly
        ' 1; in the example the first item becomes 0.3334. OrderByDescending is stable, so ties go
        ' to the earliest item in the list.
        If (1 - dRateSum) <> 0 Then
            Dim oHBlItem As SvcShared = oList.AsEnumerable().OrderByDescending(Function(x) x.SharedRate).FirstOrDefault()
            Dim Index As Integer = oList.IndexOf(oHBlItem)
            ' SvcShared is a class, so oHBlItem and oList(Index) are the same object.
            oList.Item(Index).SharedRate = oHBlItem.SharedRate + 1 - dRateSum
        End If
        Return True
    End Function
    ''' <summary>
    ''' 根据提单明细分摊(目前主供截单使用)
    ''' </summary>
    ''' <param name="strMyTruckIDs">车次ID组</param>
    ''' <param name="oList">分摊列表</param>
    ''' <param name="strMyErrMsg">错误信息</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function TruckCostShared(ByVal strMyTruckIDs As String, ByRef oList As List(Of SvcShared), Optional ByRef strMyErrMsg As String = "") As Boolean
        oList = New List(Of SvcShared)
        ' Only digits, commas and whitespace may pass, because the text is pasted directly into
        ' the IN list; Nothing is checked as an empty string.
        If Not System.Text.RegularExpressions.Regex.IsMatch(If(strMyTruckIDs, ""), "^[\d,\s]*$") Then
            strMyErrMsg = "车次ID格式不正确"
            Return False
        End If
        ' Each matching SvcTruckBill row becomes one item carrying its truck bill and bill IDs.
        Dim strSql As String = "select TruckBillID,HBillID,TrkQtyCount,TrkWeightCount,TrkVolumnCount from SvcTruckBill where TruckBillID in (" & strMyTruckIDs & ")"
        Dim oDt As DataTable = G_objService.DB_ExecSelectSQLTable(strSql, False)
        If oDt IsNot Nothing Then
            For Each drR As DataRow In oDt.Rows
                oList.Add(New SvcShared With {.TruckBillID = Convert.ToInt32(drR("TruckBillID")), .HBillID = Convert.ToInt32(drR("HBillID")), .Quantity = Convert.ToInt32(drR("TrkQtyCount")), .Volumn = Convert.ToDecimal(drR("TrkVolumnCount")), .Weight = Convert.ToDecimal(drR("TrkWeightCount"))})
            Next
        End If
        ' Volume is the basis here; volumes 2 and 1 give 0.6667 and 0.3333, which total 1 and need
        ' no adjustment.
        Dim dvolumnSum As Decimal = oList.AsEnumerable.Sum(Function(x) x.Volumn)
        If dvolumnSum = 0 Then
            strMyErrMsg = "合计体积为0,不能根据体积进行分摊"
            Return False
        End If

        For Each Item As SvcShared In oList
            Dim index As Integer = oList.IndexOf(Item)
            oList.Item(index).SharedRate = Math.Round(Item.Volumn / dvolumnSum, 4)
        Next
        Dim dRateSum As Decimal = oList.AsEnumerable.Sum(Function(x) x.SharedRate)
        ' The same largest-rate adjustment as the order method makes the rates total exactly 1.
        If (1 - dRateSum) <> 0 Then
            Dim oHBlItem As SvcShared = oList.AsEnumerable().OrderByDescending(Function(x) x.SharedRate).FirstOrDefault()
            Dim Index As Integer = oList.IndexOf(oHBlItem)
            oList.Item(Index).SharedRate = oHBlItem.SharedRate + 1 - dRateSum
        End If
        Return True

    End Function
End Class
''' <summary>
''' Data holder filled by FeeShared: only TruckCostShared sets TruckBillID, only OrderBillCostShared
''' sets FeeWeight and Code, and unset members keep 0 or Nothing.
''' </summary>
Public Class SvcShared
    Dim lHBillID As Integer '提单位ID
    Dim lTruckBillID As Integer '车次明细ID
    Dim lQuantity As Integer   '件数
    Dim dWeight As Decimal     '重量
    Dim dVolumn As Decimal     '体积
    Dim dFeeWeight As Decimal     '计费重量
    ''' <summary>
    ''' After the adjustment, the rates across one result list add up to 1.
    ''' </summary>
    Dim dSharedRate As Decimal '分摊比例
    Dim strCode As String
    Public Property HBillID() As Integer
        Get
            Return lHBillID
        End Get
        Set(ByVal value As Integer)
            lHBillID = value
        End Set
    End Property
    Public Property TruckBillID() As Integer
        Get
            Return lTruckBillID
        End Get
        Set(ByVal value As Integer)
            lTruckBillID = value
        End Set
    End Property
    Public Property Quantity() As Integer
        Get
            Return lQuantity
        End Get
        Set(ByVal value As Integer)
            lQuantity = value
        End Set
    End Property
    Public Property Weight() As Decimal
        Get
            Return dWeight
        End Get
        Set(ByVal value As Decimal)
            dWeight = value
        End Set
    End Property
    Public Property Volumn() As Decimal
        Get
            Return dVolumn
        End Get
        Set(ByVal value As Decimal)
            dVolumn = value
        End Set
    End Property
    Public Property FeeWeight() As Decimal
        Get
            Return dFeeWeight
        End Get
        Set(ByVal value As Decimal)
            dFeeWeight = value
        End Set
    End Property
    Public Property SharedRate() As Decimal
        Get
            Return dSharedRate
        End Get
        Set(ByVal value As Decimal)
            dSharedRate = value
        End Set
    End Property
    ''' <summary>
    ''' 车次明细号
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Code() As String
        Get
            Return strCode
        End Get
        Set(ByVal value As String)
            strCode = value
        End Set
    End Property
End Class
