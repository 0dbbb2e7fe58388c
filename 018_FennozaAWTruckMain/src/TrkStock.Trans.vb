' Records the arrival of a transport item with damage and shortage figures. The six-argument
' overload first does the stock-in. Then the detail row with the highest ID for that item is
' updated with bad and short quantity, weight and volume. That second step relies on the first
' call having written a detail row.
Partial Public Class TrkStock

    ''' <summary>
    ''' 运输货物到达入库（签收）：按数量入库（同 6 参数形式），并在本次入库明细上记下破损与少件的数量、重量、体积。
    ''' </summary>
    Function MakeStkInTransItem(ByVal strMySiteNo As String, ByVal lMyStockType As Integer, ByVal lMyTrkTransItemID As Integer, ByVal dQty As Double, ByVal dWT As Double, ByVal dVol As Double,
                                ByVal dBadQty As Double, ByVal dBadWT As Double, ByVal dBadVol As Double, ByVal dSmallQty As Double, ByVal dSmallWT As Double, ByVal dSmallVol As Double) As Boolean
        ' If the basic stock-in fails, nothing else is written and its error message stays in
        ' place.
        If Not MakeStkInTransItem(strMySiteNo, lMyStockType, lMyTrkTransItemID, dQty, dWT, dVol) Then Return False
        Dim cmd As New ADODB.Command
        cmd.ActiveConnection = G_objService.DBConnection
        cmd.CommandText = "Update TrkStockDetail Set StockDtlBadQty=?,StockDtlBadWT=?,StockDtlBadVol=?,StickDtlSmallQty=?,StockDtlSmallWT=?,StockDtlSmallVol=? Where TrkStockDetailID=(Select Max(TrkStockDetailID) From TrkStockDetail Where TrkTransItemID=?)"
        ' ADODB parameters bind by position, so this array order must match the first six
        ' placeholders: bad quantity, weight and volume, then small quantity, weight and volume.
        For Each d As Double In New Double() {dBadQty, dBadWT, dBadVol, dSmallQty, dSmallWT, dSmallVol}
            cmd.Parameters.Append(cmd.CreateParameter("", ADODB.DataTypeEnum.adDecimal, ADODB.ParameterDirectionEnum.adParamInput, 0, CDec(d)))
        Next
        ' The item ID binds the last placeholder, which is inside the subquery.
        cmd.Parameters.Append(cmd.CreateParameter("", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lMyTrkTransItemID))
        Try
            cmd.Execute()
            Return True
        Catch ex As Exception
            Me.ErrorMessage = ex.Message
            Return False
        End Try
    End Function

End Class
