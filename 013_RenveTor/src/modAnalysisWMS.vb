''' <summary>
''' Builds day-by-day warehouse stock reports as DataTables. Each day gets three columns named by
''' unpadded year-month-day plus 进, 出 or 存, and one extra 存 column for the day before the range
''' holds the opening stock. Two core builders read receipts and issues: one sums by stock key, the
''' other keeps one row per receipt line. The weight, volume and pallet variants call a core builder
''' and convert its quantity cells in place. Two other builders make customer-and-warehouse pallet
''' tables on their own, and private binary searches find rows in tables sorted by key.
''' </summary>
Module modAnalysisWMS

    '库存情况分析。
    Public Function WMSDayInStockTotalWT(ByVal bReCaculate As Boolean, ByVal dtDateFrom As Date, ByVal dtDateTo As Date, ByVal strAttSQLIn As String, ByVal strAttSQLOut As String) As DataTable
        Dim i As Integer, k As Integer
        Dim dt As DataTable
        Dim datStockDate As Date

        ' Gets the summed quantity table from WMSDayInStockTotalQty with the same arguments, so a
        ' True bReCaculate still rewrites InItemOutDateQty first. It then converts that table in
        ' place. WMSDayInStockTotalQty returns Nothing when it fails, and that Nothing is passed
        ' straight back.
        dt = WMSDayInStockTotalQty(bReCaculate, dtDateFrom, dtDateTo, strAttSQLIn, strAttSQLOut)
        If dt Is Nothing Then Return Nothing

        For i = 0 To dt.Rows.Count - 1
            datStockDate = DateAdd(DateInterval.Day, -1, dtDateFrom)
            For k = 0 To DateDiff("d", dtDateFrom, dtDateTo)
                Dim datOpDate As Date
                datOpDate = DateAdd(DateInterval.Day, k, dtDateFrom)
                ' Each period day's in, out and stock cell becomes quantity × InItemWeight / 1000,
                ' with no rounding. In this table InItemWeight holds the grouped WTCount value, so
                ' 40 units at a weight of 250 become 10. Cells are read through SB_MyVal because
                ' every column is typed String and unfilled cells are DBNull.
                dt.Rows(i)(Year(datOpDate) & "-" & Month(datOpDate) & "-" & Day(datOpDate) & "进") = G_objService.SB_MyVal(dt.Rows(i)(Year(datOpDate) & "-" & Month(datOpDate) & "-" & Day(datOpDate) & "进")) * G_objService.SB_MyVal(dt.Rows(i)("InItemWeight")) / 1000
                dt.Rows(i)(Year(datOpDate) & "-" & Month(datOpDate) & "-" & Day(datOpDate) & "出") = G_objService.SB_MyVal(dt.Rows(i)(Year(datOpDate) & "-" & Month(datOpDate) & "-" & Day(datOpDate) & "出")) * G_objService.SB_MyVal(dt.Rows(i)("InItemWeight")) / 1000
                dt.Rows(i)(Year(datOpDate) & "-" & Month(datOpDate) & "-" & Day(datOpDate) & "存") = G_objService.SB_MyVal(dt.Rows(i)(Year(datOpDate) & "-" & Month(datOpDate) & "-" & Day(datOpDate) & "存")) * G_objService.SB_MyVal(dt.Rows(i)("InItemWeight")) / 1000
            Next k
            ' The opening column, named after the day before dtDateFrom, is scaled after the day
            ' loop. It is not one of the 进/出/存 triples that the loop walks.
            dt.Rows(i)(Year(datStockDate) & "-" & Month(datStockDate) & "-" & Day(datStockDate) & "存") = G_objService.SB_MyVal(dt.Rows(i)(Year(datStockDate) & "-" & Month(datStockDate) & "-" & Day(datStockDate) & "存")) * G_objService.SB_MyVal(dt.Rows(i)("InItemWeight")) / 1000
            ' Totals and averages are rounded to whole units before the division by 1000, so they
            ' keep three decimals. For example, 7 units at weight 2.5 give 17.5, which
            ' Math.Round's default midpoint-to-even rule turns into 18, and the cell becomes
            ' 0.018. The daily cells are not rounded, so a total can differ slightly from the sum
            ' of its scaled days.
            dt.Rows(i)("TotalInQty") = Math.Round(G_objService.SB_MyVal(dt.Rows(i)("TotalInQty")) * G_objService.SB_MyVal(dt.Rows(i)("InItemWeight")), 0) / 1000
            dt.Rows(i)("TotalOutQty") = Math.Round(G_objService.SB_MyVal(dt.Rows(i)("TotalOutQty")) * G_objService.SB_MyVal(dt.Rows(i)("InItemWeight")), 0) / 1000
            dt.Rows(i)("AvgInQty") = Math.Round(G_objService.SB_MyVal(dt.Rows(i)("AvgInQty")) * G_objService.SB_MyVal(dt.Rows(i)("InItemWeight")), 0) / 1000
            dt.Rows(i)("AvgOutQty") = Math.Round(G_objService.SB_MyVal(dt.Rows(i)("AvgOutQty")) * G_objService.SB_MyVal(dt.Rows(i)("InItemWeight")), 0) / 1000
            dt.Rows(i)("AvgStkQty") = Math.Round(G_objService.SB_MyVal(dt.Rows(i)("AvgStkQty")) * G_objService.SB_MyVal(dt.Rows(i)("InItemWeight")), 0) / 1000
        Next i

        Return dt
    End Function
    '库存情况分析。
    Public Function WMSDayInStockTotalVOL(ByVal bReCaculate As Boolean, ByVal dtDateFrom As Date, ByVal dtDateTo As Date, ByVal strAttSQLIn As String, ByVal strAttSQLOut As String) As DataTable
        Dim i As Integer, k As Integer
        Dim dt As DataTable
        Dim datStockDate As Date

        dt = WMSDayInStockTotalQty(bReCaculate, dtDateFrom, dtDateTo, strAttSQLIn, strAttSQLOut)
        If dt Is Nothing Then Return Nothing

        For i = 0 To dt.Rows.Count - 1
            datStockDate = DateAdd(DateInterval.Day, -1, dtDateFrom)
            For k = 0 To DateDiff("d", dtDateFrom, dtDateTo)
                Dim datOpDate As Date
                datOpDate = DateAdd(DateInterval.Day, k, dtDateFrom)
                ' Uses the same walk as the weight version, but each cell is multiplied by
                ' InItemVolumn (the grouped VOLCount) and rounded to three decimals, with no
                ' division. For example, 7 units at 0.125 give 0.875.
                dt.Rows(i)(Year(datOpDate) & "-" & Month(datOpDate) & "-" & Day(datOpDate) & "进") = Math.Round(G_objService.SB_MyVal(dt.Rows(i)(Year(datOpDate) & "-" & Month(datOpDate) & "-" & Day(datOpDate) & "进")) * G_objService.SB_MyVal(dt.Rows(i)("InItemVolumn")), 3)
                dt.Rows(i)(Year(datOpDate) & "-" & Month(datOpDate) & "-" & Day(datOpDate) & "出") = Math.Round(G_objService.SB_MyVal(dt.Rows(i)(Year(datOpDate) & "-" & Month(datOpDate) & "-" & Day(datOpDate) & "出")) * G_objService.SB_MyVal(dt.Rows(i)("InItemVolumn")), 3)
                dt.Rows(i)(Year(datOpDate) & "-" & Month(datOpDate) & "-" & Day(datOpDate) & "存") = Math.Round(G_objService.SB_MyVal(dt.Rows(i)(Year(datOpDate) & "-" & Month(datOpDate) & "-" & Day(datOpDate) & "存")) * G_objService.SB_MyVal(dt.Rows(i)("InItemVolumn")), 3)
            Next k
            dt.Rows(i)(Year(datStockDate) & "-" & Month(datStockDate) & "-" & Day(datStockDate) & "存") = Math.Round(G_objService.SB_MyVal(dt.Rows(i)(Year(datStockDate) & "-" & Month(datStockDate) & "-" & Day(datStockDate) & "存")) * G_objService.SB_MyVal(dt.Rows(i)("InItemVolumn")), 3)
            ' Totals and averages use the same multiply-then-round-to-three-decimals rule as the
            ' daily cells, so here the rounding happens after scaling, not before as in the weight
            ' version.
            dt.Rows(i)("TotalInQty") = Math.Round(G_objService.SB_MyVal(dt.Rows(i)("TotalInQty")) * G_objService.SB_MyVal(dt.Rows(i)("InItemVolumn")), 3)
            dt.Rows(i)("TotalOutQty") = Math.Round(G_objService.SB_MyVal(dt.Rows(i)("TotalOutQty")) * G_objService.SB_MyVal(dt.Rows(i)("InItemVolumn")), 3)
            dt.Rows(i)("AvgInQty") = Math.Round(G_objService.SB_MyVal(dt.Rows(i)("AvgInQty")) * G_objService.SB_MyVal(dt.Rows(i)("InItemVolumn")), 3)
            dt.Rows(i)("AvgOutQty") = Math.Round(G_objService.SB_MyVal(dt.Rows(i)("AvgOutQty")) * G_objService.SB_MyVal(dt.Rows(i)("InItemVolumn")), 3)
            dt.Rows(i)("AvgStkQty") = Math.Round(G_objService.SB_MyVal(dt.Rows(i)("AvgStkQty")) * G_objService.SB_MyVal(dt.Rows(i)("InItemVolumn")), 3)
        Next i

        Return dt
    End Function


    '库存情况分析。
    Public Function WMSDayInStockTotalPalletByQty(ByVal bReCaculate As Boolean, ByVal dtDateFrom As Date, ByVal dtDateTo As Date, ByVal strAttSQLIn As String, ByVal strAttSQLOut As String) As DataTable
        Dim i As Integer, k As Integer
        Dim dt As DataTable
        Dim datStockDate As Date
        Dim deAmount As Decimal
        Dim deNewAmount As Decimal
        ' Starts from the summed quantity table and turns each period day's in, out and stock
        ' quantity into a whole number of pallets. The opening column and the total and average
        ' columns stay in units.
        dt = WMSDayInStockTotalQty(bReCaculate, dtDateFrom, dtDateTo, strAttSQLIn, strAttSQLOut)
        If dt Is Nothing Then Return Nothing

        For i = 0 To dt.Rows.Count - 1
            For k = 0 To DateDiff("d", dtDateFrom, dtDateTo)
                Dim datOpDate As Date, datOpStockDate As Date
                datOpStockDate = DateAdd(DateInterval.Day, k - 1, dtDateFrom)
                datOpDate = DateAdd(DateInterval.Day, k, dtDateFrom)
                ' InItemPCSPerPallet is read for every row and day. When it is zero, blank or
                ' negative, the row's cells are left in units, which also keeps the Mod and the
                ' division below from running with a zero divisor.
                deAmount = G_objService.SB_MyVal(dt.Rows(i)("InItemPCSPerPallet"))
                If deAmount > 0 Then
                    deNewAmount = G_objService.SB_MyVal(dt.Rows(i)(Year(datOpDate) & "-" & Month(datOpDate) & "-" & Day(datOpDate) & "进"))
                    ' Rounds up to whole pallets. 20 pieces at 10 per pallet divide evenly to 2,
                    ' while 25 leave a remainder of 5, so Int(2.5) + 1 gives 3. A negative stock
                    ' of -5 gives Int(-0.5) + 1 = 0, because Int floors toward minus infinity.
                    If deNewAmount Mod deAmount = 0 Then
                        dt.Rows(i)(Year(datOpDate) & "-" & Month(datOpDate) & "-" & Day(datOpDate) & "进") = Int(deNewAmount / deAmount)
                    Else
                        dt.Rows(i)(Year(datOpDate) & "-" & Month(datOpDate) & "-" & Day(datOpDate) & "进") = Int(deNewAmount / deAmount) + 1
                    End If

                    deNewAmount = G_objService.SB_MyVal(dt.Rows(i)(Year(datOpDate) & "-" & Month(datOpDate) & "-" & Day(datOpDate) & "出"))
                    If deNewAmount Mod deAmount = 0 Then
                        dt.Rows(i)(Year(datOpDate) & "-" & Month(datOpDate) & "-" & Day(datOpDate) & "出") = Int(deNewAmount / deAmount)
                    Else
                        dt.Rows(i)(Year(datOpDate) & "-" & Month(datOpDate) & "-" & Day(datOpDate) & "出") = Int(deNewAmount / deAmount) + 1
                    End If

                    deNewAmount = G_objService.SB_MyVal(dt.Rows(i)(Year(datOpDate) & "-" & Month(datOpDate) & "-" & Day(datOpDate) & "存"))
                    If deNewAmount Mod deAmount = 0 Then
                        dt.Rows(i)(Year(datOpDate) & "-" & Month(datOpDate) & "-" & Day(datOpDate) & "存") = Int(deNewAmount / deAmount)
                    Else
                        dt.Rows(i)(Year(datOpDate) & "-" & Month(datOpDate) & "-" & Day(datOpDate) & "存") = Int(deNewAmount / deAmount) + 1
                    End If
                End If
            Next k
        Next i

        Return dt
    End Function

    '入库单分析。
    Public Function WMSDayInStockTotalQty(ByVal bReCaculate As Boolean, ByVal dtDateFrom As Date, ByVal dtDateTo As Date, ByVal strAttSQLIn As String, ByVal strAttSQLOut As String) As DataTable
        ' Produces one row per stock key (warehouse, customer, cargo, code, style, match1) holding
        ' opening stock, per-day in, out and running stock, totals and averages. The steps must
        ' run in this order: optional recalculation of InItemOutDateQty, column creation, opening
        ' rows, period receipts (adding new keys, then sorting and de-duplicating), period issues,
        ' running stock, totals, and removal of idle rows and of the CodeAll helper column. Any
        ' exception is logged and Nothing is returned; every caller in this module checks for
        ' that.
        Dim i As Integer, k As Integer
        Dim dtInStock As DataTable
        Dim drInStock As DataRow
        Dim rdoInStock As ADODB.Recordset
        Dim strSQL As String, strCurCode As String, datStockDate As Date, tmpCurrentDate As Date, tmpPreBillDate As Date
        Dim bStayAll As Boolean
        Dim iDayDiff As Integer
        Dim deTmpAmount1 As Decimal, deTmpAmount2 As Decimal, deTmpAmount3 As Decimal
        '    先计算出期初存货、入库数量、出库数量、入出比、库存比
        Dim strFldGroup1 As String
        Dim strFldGroup2 As String
        Dim tmpKey1 As String, tmpKey2 As String, tmpKey3 As String, tmpKey4 As String
        Dim tmpIdx1 As Integer, tmpIdx2 As Integer, tmpIdx3 As Integer, tmpIdx4 As Integer
        Dim tmpMax As Integer, tmpMin As Integer
        Dim bStillNewDate As Boolean
        Dim tmpDateIn As Date, tmpDateOut As Date, tmpCurrentDate2 As Date
        strSQL = ""
        dtInStock = New DataTable
        bStayAll = False
        strCurCode = ""
        '计算开始时期
        iDayDiff = DateDiff("d", dtDateFrom, dtDateTo) + 1
        '创建表头
        dtInStock.Columns.Add("CodeAll", System.Type.GetType("System.String"))
        dtInStock.Columns.Add("CustomerNo", System.Type.GetType("System.String"))
        dtInStock.Columns.Add("WareHouseNo", System.Type.GetType("System.String"))
        dtInStock.Columns.Add("InItemCargoNo", System.Type.GetType("System.String"))
        dtInStock.Columns.Add("WareHouseName", System.Type.GetType("System.String"))
        dtInStock.Columns.Add("CustomerName", System.Type.GetType("System.String"))
        dtInStock.Columns.Add("MaterialName", System.Type.GetType("System.String"))
        dtInStock.Columns.Add("InItemCodeNo", System.Type.GetType("System.String"))
        dtInStock.Columns.Add("InItemStyleNo", System.Type.GetType("System.String"))
        dtInStock.Columns.Add("InItemMatch1No", System.Type.GetType("System.String"))
        dtInStock.Columns.Add("MatLocationNo", System.Type.GetType("System.String"))
        ' Every column, numeric ones included, is typed String. Numbers are stored as converted
        ' text and always read back through SB_MyVal before any arithmetic.
        dtInStock.Columns.Add("InItemWeight", System.Type.GetType("System.String"))
        dtInStock.Columns.Add("InItemVolumn", System.Type.GetType("System.String"))
        dtInStock.Columns.Add("InItemPCSPerPallet", System.Type.GetType("System.String"))
        dtInStock.Columns.Add("TotalInQty", System.Type.GetType("System.String"))
        dtInStock.Columns.Add("TotalOutQty", System.Type.GetType("System.String"))
        dtInStock.Columns.Add("AvgInQty", System.Type.GetType("System.String"))
        dtInStock.Columns.Add("AvgOutQty", System.Type.GetType("System.String"))
        dtInStock.Columns.Add("AvgStkQty", System.Type.GetType("System.String"))

        '期初存货(前一天)
        datStockDate = DateAdd("d", -1, dtDateFrom)

        ' The opening-stock column is named after the day before dtDateFrom. The running-stock
        ' loop reads it as the previous day of the first period day, so its name must follow the
        ' same unpadded pattern as the day columns.
        dtInStock.Columns.Add(Year(datStockDate) & "-" & Month(datStockDate) & "-" & Day(datStockDate) & "存", System.Type.GetType("System.String"))


        Try
            '如果需要重新计算
            If bReCaculate = True Then
                '更新出库日期前库存数量
                strSQL = "Update WMSInItem Set InItemOutDateQty=ISNULL((Select SUM(OutItemQty) From WMSOutItem,WMSOutMain Where WMSOutItem.OutMainID=WMSOutMain.OutMainID And WMSOutItem.InItemID =WMSInItem.InItemID And WMSOutMain.OutMainDate<'" & G_objService.GetShowDate(dtDateFrom) & "'),0)"
                G_objService.DB_ExecUpdateSQL(strSQL, False)

            End If
            '创建表头
            k = 1
            ' Adds a 进, 出, 存 column triple for every day from dtDateFrom to dtDateTo inclusive;
            ' DateDiff gives the last index, so a two-day range runs i = 0 and 1. Month and day
            ' are not zero-padded, and every later lookup rebuilds names the same way.
            For i = 0 To DateDiff("d", dtDateFrom, dtDateTo)   '指定计算出总天数开始时期
                tmpCurrentDate = DateAdd(DateInterval.Day, i, dtDateFrom)
                dtInStock.Columns.Add(Year(tmpCurrentDate) & "-" & Month(tmpCurrentDate) & "-" & Day(tmpCurrentDate) & "进", System.Type.GetType("System.String"))
                dtInStock.Columns.Add(Year(tmpCurrentDate) & "-" & Month(tmpCurrentDate) & "-" & Day(tmpCurrentDate) & "出", System.Type.GetType("System.String"))
                dtInStock.Columns.Add(Year(tmpCurrentDate) & "-" & Month(tmpCurrentDate) & "-" & Day(tmpCurrentDate) & "存", System.Type.GetType("System.String"))
            Next i

            ''各个分子
            strFldGroup1 = " Group By WMSInMain.WareHouseNo,WMSInMStkN.ObjectNameC,WMSInMain.InCustomerNo,InCustomerNo.ObjectnameC,InItemCargoNo,WMSItCNo.MaterialNameC,InItemCodeNo,InItemStyleNo,InItemMatch1No,MTMaterial.MatLocationNo,WTCount,VOLCount "
            ''各个种类存货增加到DATATABLE中(期初入库)
            ''同一个商品(入库)
            '计算出期初入库数量
            strFldGroup2 = " Group By WMSOutMain.WareHouseNo,WMSOutMStkN.ObjectNameC,WMSOutMain.OutCustomerNo,OutCustomerNo.ObjectnameC,OutItemCargoNo,WMSItCNo.MaterialNameC,OutItemCodeNo,OutItemStyleNo,OutItemMatch1No,MTMaterial.MatLocationNo"


            ''将所有翻译街道DATATABLE
            strSQL = "Select WMSInMain.WareHouseNo,WMSInMStkN.objectnamec as WareHouseNamec,WMSInMain.InCustomerNo,InCustomerNo.ObjectnameC as CustomernameC,InItemCargoNo,WMSItCNo.MaterialNameC,InItemCodeNo,InItemStyleNo,InItemMatch1No,MTMaterial.MatLocationNo,Sum(InItemQty-InItemOutDateQty) As KCInventoryQty,WTCount,VOLCount"
            ' The receipt grouping also includes MatLocationNo, WTCount and VOLCount. One stock
            ' key can therefore come back as several rows when those differ, and such repeats
            ' share one CodeAll until the sort and de-duplication step below leaves a single row
            ' per key.
            strSQL = strSQL & " From WMSInMain,WMSInItem,MTObject As WMSInMStkN,MTObject As InCustomerNo, MTMaterial As WMSItCNo,MTMaterial,WMSMTPackage "
            ' The *= operator is the legacy SQL Server outer-join form. Receipts still qualify
            ' when their warehouse, customer or package record is missing, and then carry null
            ' names. Only confirmed receipts (ConFirmFlag=1) count.
            strSQL = strSQL & " Where WMSInMain.InMainID=WMSInItem.InMainID and WMSInMain.ConFirmFlag=1 And WMSInMain.WareHouseNo *= WMSInMStkN.ObjectNo And WMSInMain.InCustomerNo *= InCustomerNo.ObjectNo And WMSInItem.InItemCargoNo = WMSItCNo.MaterialNo And WMSInItem.InItemCargoNo = MTMaterial.MaterialNo  And WMSItCNo.WMSPackageID*=WMSMTPackage.WMSPackageID"
            ' strAttSQLIn is inserted as raw SQL between fixed conditions, so it must be empty or
            ' a run of complete ' And ...' clauses over the tables joined here.
            strSQL = strSQL & strAttSQLIn
            ' Opening stock covers confirmed receipts dated before dtDateFrom whose remaining
            ' quantity, InItemQty minus InItemOutDateQty, is positive. That quantity is summed per
            ' group as KCInventoryQty.
            strSQL = strSQL & " And WMSInMain.InMainDate<'" & G_objService.GetShowDate(dtDateFrom) & "'"
            strSQL = strSQL & " And (InItemQty-InItemOutDateQty)>0"
            strSQL = strSQL & strFldGroup1
            ' Rows come back ordered on the key fields and are appended in that order. The first
            ' receipt pass below binary-searches only these rows by CodeAll, so it depends on this
            ' order matching the text order of CodeAll.
            strSQL = strSQL & " Order By WMSInMain.WareHouseNo,WMSInMain.InCustomerNo,InItemCargoNo,InItemCodeNo,InItemStyleNo,InItemMatch1No"
            rdoInStock = G_objService.DB_ExecSelectSQL(strSQL, False)

            Do While rdoInStock.EOF = False

                drInStock = dtInStock.NewRow

                drInStock("CustomerNo") = G_objService.SB_MyTrim(rdoInStock.Fields("InCustomerNo").Value)
                drInStock("WareHouseNo") = G_objService.SB_MyTrim(rdoInStock.Fields("WareHouseNo").Value)
                drInStock("InItemCargoNo") = G_objService.SB_MyTrim(rdoInStock.Fields("InItemCargoNo").Value)


                drInStock("WareHouseName") = G_objService.SB_MyTrim(rdoInStock.Fields("WareHouseNameC").Value)
                drInStock("CustomerName") = G_objService.SB_MyTrim(rdoInStock.Fields("CustomernameC").Value)
                drInStock("MaterialName") = G_objService.SB_MyTrim(rdoInStock.Fields("MaterialNameC").Value)
                drInStock("InItemCodeNo") = G_objService.SB_MyTrim(rdoInStock.Fields("InItemCodeNo").Value)
                drInStock("InItemStyleNo") = G_objService.SB_MyTrim(rdoInStock.Fields("InItemStyleNo").Value)
                drInStock("InItemMatch1No") = G_objService.SB_MyTrim(rdoInStock.Fields("InItemMatch1No").Value)
                drInStock("MatLocationNo") = G_objService.SB_MyTrim(rdoInStock.Fields("MatLocationNo").Value)

                drInStock("InItemWeight") = G_objService.SB_MyTrim(rdoInStock.Fields("WTCount").Value)
                drInStock("InItemVolumn") = G_objService.SB_MyTrim(rdoInStock.Fields("VOLCount").Value)

                ' Each key part goes through SB_GetStringFixLength with widths 10, 10, 10, 50, 50,
                ' 50 before the parts are joined. Every place in this function that builds a key
                ' uses the same parts, widths, order and upper-casing, and must keep doing so or
                ' lookups will miss.
                strCurCode = G_objService.SB_GetStringFixLength(drInStock("WareHouseNo"), 10, True)
                strCurCode = strCurCode & G_objService.SB_GetStringFixLength(drInStock("CustomerNo"), 10, True)
                strCurCode = strCurCode & G_objService.SB_GetStringFixLength(drInStock("InItemCargoNo"), 10, True)
                strCurCode = strCurCode & G_objService.SB_GetStringFixLength(drInStock("InItemCodeNo"), 50, True)
                strCurCode = strCurCode & G_objService.SB_GetStringFixLength(drInStock("InItemStyleNo"), 50, True)
                strCurCode = strCurCode & G_objService.SB_GetStringFixLength(drInStock("InItemMatch1No"), 50, True)

                drInStock("CodeAll") = strCurCode.ToUpper

                ' The summed remaining quantity becomes the opening-stock cell. The period columns
                ' stay DBNull until receipts or issues fill them.
                drInStock(Year(datStockDate) & "-" & Month(datStockDate) & "-" & Day(datStockDate) & "存") = G_objService.SB_MyVal(rdoInStock.Fields("KCInventoryQty").Value)

                dtInStock.Rows.Add(drInStock)

                rdoInStock.MoveNext()

            Loop
            '按日期累加入库数量
            ''把期间内入库加入dtInStock
            strSQL = " Select Year(InMainDate) as GYear,Month(InMainDate)as GMonth,Day(InMainDate)as GDay,WMSInMain.WareHouseNo,WMSInMStkN.ObjectnameC as WareHouseNameC,WMSInMain.InCustomerNo,InCustomerNo.ObjectnameC as CustomernameC,InItemCargoNo,WMSItCNo.MaterialNameC,InItemCodeNo,InItemStyleNo,InItemMatch1No,MTMaterial.MatLocationNo,Sum(InItemQty) As InInventoryQty,Sum(InPackageQty) As InInventoryPkgQty,WTCount,VOLCount"
            strSQL = strSQL & " from WMSInMain,WMSInItem,MTObject As WMSInMStkN,MTObject As InCustomerNo, MTMaterial As WMSItCNo,MTMaterial,WMSMTPackage "
            strSQL = strSQL & " Where WMSInMain.InMainID=WMSInItem.InMainID and WMSInMain.ConFirmFlag=1 And WMSInMain.WareHouseNo *= WMSInMStkN.ObjectNo And WMSInMain.InCustomerNo *= InCustomerNo.ObjectNo And WMSInItem.InItemCargoNo = WMSItCNo.MaterialNo And WMSInItem.InItemCargoNo = MTMaterial.MaterialNo  And WMSItCNo.WMSPackageID*=WMSMTPackage.WMSPackageID"
            strSQL = strSQL & strAttSQLIn
            strSQL = strSQL & " And WMSInMain.InMainDate>='" & G_objService.GetShowDate(dtDateFrom) & "' and WMSInMain.InMainDate<'" & G_objService.GetShowDate(DateAdd(DateInterval.Day, 1, dtDateTo)) & "'"
            strSQL = strSQL & strFldGroup1 & ",Year(InMainDate),Month(InMainDate),Day(InMainDate)"
            strSQL = strSQL & " Order By WMSInMain.WareHouseNo,WMSInMain.InCustomerNo,InItemCargoNo,InItemCodeNo,InItemStyleNo,InItemMatch1No,GYear,GMonth,GDay"
            tmpKey1 = "GoogleBing" : tmpKey2 = "GoogleBing" : tmpKey3 = "GoogleBing"
            tmpIdx1 = -1 : tmpIdx2 = -1 : tmpIdx3 = -1 : tmpIdx4 = -1
            ' tmpMax fixes the search range to the opening rows. Rows appended in the loop below
            ' lie beyond that range, so a key first seen in the period is appended once for each
            ' day it had receipts, and the later sort and de-duplication reduce those repeats to
            ' one row.
            tmpMax = dtInStock.Rows.Count - 1
            rdoInStock = New ADODB.Recordset
            ' The period receipts are opened through DB_GetRecordSet with a dynamic cursor because
            ' this recordset is read twice: first to add missing keys, then, after MoveFirst, to
            ' post quantities into the rebuilt table.
            G_objService.DB_GetRecordSet(rdoInStock, strSQL, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly, -1)
            ' The EOF guard skips both passes when the period has no receipts, which also keeps
            ' MoveFirst from being called on an empty recordset, something ADO refuses.
            If rdoInStock.EOF = False Then
                Do While rdoInStock.EOF = False
                    strCurCode = G_objService.SB_GetStringFixLength(G_objService.SB_MyTrim(rdoInStock.Fields("WareHouseNo").Value), 10, True)
                    strCurCode = strCurCode & G_objService.SB_GetStringFixLength(G_objService.SB_MyTrim(rdoInStock.Fields("InCustomerNo").Value), 10, True)
                    strCurCode = strCurCode & G_objService.SB_GetStringFixLength(G_objService.SB_MyTrim(rdoInStock.Fields("InItemCargoNo").Value), 10, True)
                    strCurCode = strCurCode & G_objService.SB_GetStringFixLength(G_objService.SB_MyTrim(rdoInStock.Fields("InItemCodeNo").Value), 50, True)
                    strCurCode = strCurCode & G_objService.SB_GetStringFixLength(G_objService.SB_MyTrim(rdoInStock.Fields("InItemStyleNo").Value), 50, True)
                    strCurCode = strCurCode & G_objService.SB_GetStringFixLength(G_objService.SB_MyTrim(rdoInStock.Fields("InItemMatch1No").Value), 50, True)

                    ' A negative result means the key had no opening stock. A row is then created
                    ' with names, weight and volume but no quantities, and the second pass fills
                    ' its 进 cells.
                    tmpIdx1 = SubBinSearch(dtInStock, "CodeAll", strCurCode.ToUpper, 0, tmpMax)
                    If tmpIdx1 < 0 Then
                        ''不是期初存货
                        drInStock = dtInStock.NewRow
                        drInStock("CustomerNo") = G_objService.SB_MyTrim(rdoInStock.Fields("InCustomerNo").Value)
                        drInStock("WareHouseNo") = G_objService.SB_MyTrim(rdoInStock.Fields("WareHouseNo").Value)
                        drInStock("InItemCargoNo") = G_objService.SB_MyTrim(rdoInStock.Fields("InItemCargoNo").Value)

                        drInStock("WareHouseName") = G_objService.SB_MyTrim(rdoInStock.Fields("WareHouseNameC").Value)
                        drInStock("CustomerName") = G_objService.SB_MyTrim(rdoInStock.Fields("CustomernameC").Value)
                        drInStock("MaterialName") = G_objService.SB_MyTrim(rdoInStock.Fields("MaterialNameC").Value)
                        drInStock("InItemCodeNo") = G_objService.SB_MyTrim(rdoInStock.Fields("InItemCodeNo").Value)
                        drInStock("InItemStyleNo") = G_objService.SB_MyTrim(rdoInStock.Fields("InItemStyleNo").Value)
                        drInStock("InItemMatch1No") = G_objService.SB_MyTrim(rdoInStock.Fields("InItemMatch1No").Value)
                        drInStock("MatLocationNo") = G_objService.SB_MyTrim(rdoInStock.Fields("MatLocationNo").Value)

                        drInStock("InItemWeight") = G_objService.SB_MyTrim(rdoInStock.Fields("WTCount").Value)
                        drInStock("InItemVolumn") = G_objService.SB_MyTrim(rdoInStock.Fields("VOLCount").Value)
                        drInStock("CodeAll") = strCurCode.ToUpper

                        dtInStock.Rows.Add(drInStock)
                    End If
                    rdoInStock.MoveNext()
                Loop
                ' Sorting by CodeAll and copying through DefaultView.ToTable gives a new table
                ' whose physical row order is the sorted order. The full-range binary searches
                ' that follow need that order.
                dtInStock.DefaultView.Sort = "CodeAll ASC"
                dtInStock = dtInStock.DefaultView.ToTable
                '删除重复记录
                For i = dtInStock.Rows.Count - 1 To 1 Step -1
                    If dtInStock.Rows(i)("CodeAll") = dtInStock.Rows(i - 1)("CodeAll") Then
                        dtInStock.Rows(i).Delete()
                    End If
                Next i
                ' The second pass over the same receipts adds each row's InInventoryQty to the 进
                ' cell for GYear-GMonth-GDay. That text must match the unpadded column names. The
                ' quantity is added, not assigned, so several result rows for one key and day, for
                ' instance with different WTCount, sum together.
                rdoInStock.MoveFirst()
                Do While rdoInStock.EOF = False
                    strCurCode = G_objService.SB_GetStringFixLength(G_objService.SB_MyTrim(rdoInStock.Fields("WareHouseNo").Value), 10, True)
                    strCurCode = strCurCode & G_objService.SB_GetStringFixLength(G_objService.SB_MyTrim(rdoInStock.Fields("InCustomerNo").Value), 10, True)
                    strCurCode = strCurCode & G_objService.SB_GetStringFixLength(G_objService.SB_MyTrim(rdoInStock.Fields("InItemCargoNo").Value), 10, True)
                    strCurCode = strCurCode & G_objService.SB_GetStringFixLength(G_objService.SB_MyTrim(rdoInStock.Fields("InItemCodeNo").Value), 50, True)
                    strCurCode = strCurCode & G_objService.SB_GetStringFixLength(G_objService.SB_MyTrim(rdoInStock.Fields("InItemStyleNo").Value), 50, True)
                    strCurCode = strCurCode & G_objService.SB_GetStringFixLength(G_objService.SB_MyTrim(rdoInStock.Fields("InItemMatch1No").Value), 50, True)

                    tmpIdx1 = SubBinSearch(dtInStock, "CodeAll", strCurCode.ToUpper, 0, dtInStock.Rows.Count - 1)
                    If tmpIdx1 >= 0 Then
                        dtInStock.Rows(tmpIdx1)(G_objService.SB_MyTrim(rdoInStock.Fields("GYear").Value) & "-" & G_objService.SB_MyTrim(rdoInStock.Fields("GMonth").Value) & "-" & G_objService.SB_MyTrim(rdoInStock.Fields("GDay").Value) & "进") = _
                          G_objService.SB_MyVal(dtInStock.Rows(tmpIdx1)(G_objService.SB_MyTrim(rdoInStock.Fields("GYear").Value) & "-" & G_objService.SB_MyTrim(rdoInStock.Fields("GMonth").Value) & "-" & G_objService.SB_MyTrim(rdoInStock.Fields("GDay").Value) & "进")) + _
                          G_objService.SB_MyVal(rdoInStock.Fields("InInventoryQty").Value)

                    Else
                        ' A receipt whose key is still not found is only written to the debug log
                        ' and stays out of the report.
                        G_objService.Sys_WriteDebug("WMSDayInStockTotalQty", "期间入库 Not in List 入库数量" & strCurCode)
                    End If

                    rdoInStock.MoveNext()
                Loop
            End If
            '根据出库数量计算库存数量
            strSQL = "Select Year(OutMainDate) as Gyear,Month(OutMainDate)as GMonth,Day(OutMainDate)as GDay,WMSOutMain.WareHouseNo,WMSOutMStkN.ObjectnameC as WareHouseNameC,WMSOutMain.OutCustomerNo,OutCustomerNo.ObjectnameC as CustomernameC,OutItemCargoNo,WMSItCNo.MaterialNameC,OutItemCodeNo,OutItemStyleNo,OutItemMatch1No,MTMaterial.MatLocationNo,Sum(OutItemQty) As OutInventoryQty,Sum(OutPackageQty) As OutInventoryPkgQty"
            strSQL = strSQL & " from WMSOutMain,WMSOutItem,WMSInItem,MTObject As WMSOutMStkN,MTObject As OutCustomerNo, MTMaterial As WMSItCNo,MTMaterial "
            strSQL = strSQL & " Where WMSOutMain.OutMainID=WMSOutItem.OutMainID And WMSOutItem.InItemID=WMSInItem.InItemID And WMSOutMain.WareHouseNo *= WMSOutMStkN.ObjectNo And WMSOutMain.OutCustomerNo *= OutCustomerNo.ObjectNo And WMSOutItem.OutItemCargoNo = WMSItCNo.MaterialNo And WMSOutItem.OutItemCargoNo=MTMaterial.MaterialNo "
            strSQL = strSQL & strAttSQLOut
            ' Both date filters are half-open: on or after dtDateFrom and before the day after
            ' dtDateTo. Entries at any time on the last day are therefore included, and the same
            ' pattern is used for receipts.
            strSQL = strSQL & " And WMSOutMain.OutMainDate>='" & G_objService.GetShowDate(dtDateFrom) & "' and WMSOutMain.OutMainDate<'" & G_objService.GetShowDate(DateAdd(DateInterval.Day, 1, dtDateTo)) & "'"
            strSQL = strSQL & strFldGroup2 & ",Year(OutMainDate),Month(OutMainDate),Day(OutMainDate)"
            strSQL = strSQL & " Order By WMSOutMain.WareHouseNo,WMSOutMain.OutCustomerNo,OutItemCargoNo,OutItemCodeNo,OutItemStyleNo,OutItemMatch1No,GYear,GMonth,GDay"
            rdoInStock = G_objService.DB_ExecSelectSQL(strSQL, False)
            Do While rdoInStock.EOF = False
                strCurCode = G_objService.SB_GetStringFixLength(G_objService.SB_MyTrim(rdoInStock.Fields("WareHouseNo").Value), 10, True)
                strCurCode = strCurCode & G_objService.SB_GetStringFixLength(G_objService.SB_MyTrim(rdoInStock.Fields("OutCustomerNo").Value), 10, True)
                strCurCode = strCurCode & G_objService.SB_GetStringFixLength(G_objService.SB_MyTrim(rdoInStock.Fields("OutItemCargoNo").Value), 10, True)
                strCurCode = strCurCode & G_objService.SB_GetStringFixLength(G_objService.SB_MyTrim(rdoInStock.Fields("OutItemCodeNo").Value), 50, True)
                strCurCode = strCurCode & G_objService.SB_GetStringFixLength(G_objService.SB_MyTrim(rdoInStock.Fields("OutItemStyleNo").Value), 50, True)
                strCurCode = strCurCode & G_objService.SB_GetStringFixLength(G_objService.SB_MyTrim(rdoInStock.Fields("OutItemMatch1No").Value), 50, True)

                ' Searches the whole sorted table. Issues for a key that had neither opening stock
                ' nor period receipts are logged and dropped, so the report never shows goods
                ' leaving a key it does not list.
                tmpIdx3 = SubBinSearch(dtInStock, "CodeAll", strCurCode.ToUpper, 0, dtInStock.Rows.Count - 1)
                If tmpIdx3 >= 0 Then
                    dtInStock.Rows(tmpIdx3)(G_objService.SB_MyTrim(rdoInStock.Fields("GYear").Value) & "-" & G_objService.SB_MyTrim(rdoInStock.Fields("GMonth").Value) & "-" & G_objService.SB_MyTrim(rdoInStock.Fields("GDay").Value) & "出") = _
                      G_objService.SB_MyVal(dtInStock.Rows(tmpIdx3)(G_objService.SB_MyTrim(rdoInStock.Fields("GYear").Value) & "-" & G_objService.SB_MyTrim(rdoInStock.Fields("GMonth").Value) & "-" & G_objService.SB_MyTrim(rdoInStock.Fields("GDay").Value) & "出")) + _
                      G_objService.SB_MyVal(rdoInStock.Fields("OutInventoryQty").Value)

                Else
                    G_objService.Sys_WriteDebug("WMSDayInStockTotalQty", "期间出库 Not in List 出库数量" & strCurCode)
                End If
                rdoInStock.MoveNext()
            Loop

            '存期跟随存
            For i = 0 To dtInStock.Rows.Count - 1
                dtInStock.Rows(i)(Year(dtDateFrom) & "-" & Month(dtDateFrom) & "-" & Day(dtDateFrom) & "存") = G_objService.SB_MyVal(dtInStock.Rows(i)(Year(dtDateFrom) & "-" & Month(dtDateFrom) & "-" & Day(dtDateFrom) & "存")) + G_objService.SB_MyVal(dtInStock.Rows(i)(Year(dtDateFrom) & "-" & Month(dtDateFrom) & "-" & Day(dtDateFrom) & "进")) - G_objService.SB_MyVal(dtInStock.Rows(i)(Year(dtDateFrom) & "-" & Month(dtDateFrom) & "-" & Day(dtDateFrom) & "出"))
            Next i


            '平均量....
            deTmpAmount1 = 0   '存进数量
            deTmpAmount2 = 0   '存出数量
            deTmpAmount3 = 0   '存数量

            ' Running stock for each row: a day's 存 = the previous day's 存 + that day's 进 − 出, and
            ' day k = 0 reads the opening column. For example, opening 10 followed by days with in
            ' 5/out 3 and in 0/out 4 gives 12 and then 8. This must run after receipts and issues
            ' are both posted, in ascending day order, because each day reads the one before.
            For i = 0 To dtInStock.Rows.Count - 1
                deTmpAmount1 = 0
                deTmpAmount2 = 0
                deTmpAmount3 = 0
                For k = 0 To iDayDiff - 1
                    tmpDateIn = DateAdd(DateInterval.Day, k - 1, dtDateFrom)
                    tmpDateOut = DateAdd(DateInterval.Day, k, dtDateFrom)
                    dtInStock.Rows(i)(Year(tmpDateOut) & "-" & Month(tmpDateOut) & "-" & Day(tmpDateOut) & "存") = _
                              G_objService.SB_MyVal(dtInStock.Rows(i)(Year(tmpDateIn) & "-" & Month(tmpDateIn) & "-" & Day(tmpDateIn) & "存")) + _
                              G_objService.SB_MyVal(dtInStock.Rows(i)(Year(tmpDateOut) & "-" & Month(tmpDateOut) & "-" & Day(tmpDateOut) & "进")) - _
                              G_objService.SB_MyVal(dtInStock.Rows(i)(Year(tmpDateOut) & "-" & Month(tmpDateOut) & "-" & Day(tmpDateOut) & "出"))

                    ' Keeps running sums for each row: total in, total out, and the sum of daily
                    ' closing stock. The last sum divided by the day count gives average stock, so
                    ' closing stock of 12 and 8 over two days averages 10.
                    deTmpAmount1 = Convert.ToDouble(deTmpAmount1) + G_objService.SB_MyVal(dtInStock.Rows(i)(Year(tmpDateOut) & "-" & Month(tmpDateOut) & "-" & Day(tmpDateOut) & "进"))
                    deTmpAmount2 = Convert.ToDouble(deTmpAmount2) + G_objService.SB_MyVal(dtInStock.Rows(i)(Year(tmpDateOut) & "-" & Month(tmpDateOut) & "-" & Day(tmpDateOut) & "出"))
                    deTmpAmount3 = Convert.ToDouble(deTmpAmount3) + G_objService.SB_MyVal(dtInStock.Rows(i)(Year(tmpDateOut) & "-" & Month(tmpDateOut) & "-" & Day(tmpDateOut) & "存"))
                Next k
                dtInStock.Rows(i)("TotalInQty") = deTmpAmount1
                dtInStock.Rows(i)("TotalOutQty") = deTmpAmount2

                ' Averages are rounded to whole units with Math.Round's midpoint-to-even rule, so
                ' an average of 2.5 becomes 2. They are left blank when the range has no days,
                ' which also avoids dividing by zero.
                If iDayDiff > 0 Then
                    dtInStock.Rows(i)("AvgInQty") = Math.Round(deTmpAmount1 / iDayDiff, 0)
                    dtInStock.Rows(i)("AvgOutQty") = Math.Round(deTmpAmount2 / iDayDiff, 0)
                    dtInStock.Rows(i)("AvgStkQty") = Math.Round(deTmpAmount3 / iDayDiff, 0)
                End If
            Next i

            '不按字母顺序往下拉，分析内容为0可以去掉
            For i = dtInStock.Rows.Count - 1 To 0 Step -1
                ' Drops a row when none of its period 进, 出 or 存 cells is positive. The opening
                ' column is not checked, so a key whose running stock stays at or below zero with
                ' no movement is dropped as well. The loop runs from the last row down because
                ' RemoveAt shifts the rows after the removed one.
                bStayAll = True
                For k = 0 To DateDiff("d", dtDateFrom, dtDateTo)
                    tmpCurrentDate2 = DateAdd(DateInterval.Day, k, dtDateFrom)
                    If G_objService.SB_MyVal(dtInStock.Rows(i)(Year(tmpCurrentDate2) & "-" & Month(tmpCurrentDate2) & "-" & Day(tmpCurrentDate2) & "进")) > 0 Then
                        bStayAll = False
                    End If
                    If G_objService.SB_MyVal(dtInStock.Rows(i)(Year(tmpCurrentDate2) & "-" & Month(tmpCurrentDate2) & "-" & Day(tmpCurrentDate2) & "出")) > 0 Then
                        bStayAll = False
                    End If
                    If G_objService.SB_MyVal(dtInStock.Rows(i)(Year(tmpCurrentDate2) & "-" & Month(tmpCurrentDate2) & "-" & Day(tmpCurrentDate2) & "存")) > 0 Then
                        bStayAll = False
                    End If
                Next k
                If bStayAll = True Then
                    dtInStock.Rows.RemoveAt(i)
                End If
            Next i

            '删除column
            dtInStock.Columns.Remove("CodeAll")

            ' By this point CodeAll is gone, so callers and the weight, volume and pallet
            ' conversions see only the descriptive, total, average and day columns.
            Return dtInStock
        Catch ex As Exception
            ' Any failure lands here, including a day column that cannot be found for an
            ' unexpected date text. The error is logged and Nothing is returned instead of a
            ' partial table.
            G_objService.Sys_WriteDebug("WMSDayInStockTotalQty", ex.ToString)
            Return Nothing
        End Try
    End Function

    '入库情况分析。
    Public Function WMSDateInStockItemWT(ByVal bReCaculate As Boolean, ByVal dtDateFrom As Date, ByVal dtDateTo As Date, ByVal strAttSQLIn As String, ByVal strAttSQLOut As String) As DataTable
        Dim i As Integer, k As Integer
        Dim dtInStock As DataTable
        Dim datStockDate As Date

        ' Works on the per-receipt-line table from WMSDateInStockItemQty. There, InItemWeight is
        ' the receipt line's own weight field, while the material's WTCount sits in MatWeight and
        ' is not used for this conversion.
        dtInStock = WMSDateInStockItemQty(bReCaculate, dtDateFrom, dtDateTo, strAttSQLIn, strAttSQLOut)
        If dtInStock Is Nothing Then Return Nothing

        For i = 0 To dtInStock.Rows.Count - 1
            datStockDate = DateAdd(DateInterval.Day, -1, dtDateFrom)
            ' The opening cell and every period day's in, out and stock cell become quantity ×
            ' InItemWeight / 1000, unrounded, so 40 units at weight 250 give 10. This table has no
            ' total or average columns to convert.
            dtInStock.Rows(i)(Year(datStockDate) & "-" & Month(datStockDate) & "-" & Day(datStockDate) & "存") = G_objService.SB_MyVal(dtInStock.Rows(i)(Year(datStockDate) & "-" & Month(datStockDate) & "-" & Day(datStockDate) & "存")) * G_objService.SB_MyVal(dtInStock.Rows(i)("InItemWeight")) / 1000
            For k = 0 To DateDiff("d", dtDateFrom, dtDateTo)
                Dim datOpDate As Date
                datStockDate = DateAdd(DateInterval.Day, k - 1, dtDateFrom)
                datOpDate = DateAdd(DateInterval.Day, k, dtDateFrom)
                dtInStock.Rows(i)(Year(datOpDate) & "-" & Month(datOpDate) & "-" & Day(datOpDate) & "进") = G_objService.SB_MyVal(dtInStock.Rows(i)(Year(datOpDate) & "-" & Month(datOpDate) & "-" & Day(datOpDate) & "进")) * G_objService.SB_MyVal(dtInStock.Rows(i)("InItemWeight")) / 1000
                dtInStock.Rows(i)(Year(datOpDate) & "-" & Month(datOpDate) & "-" & Day(datOpDate) & "出") = G_objService.SB_MyVal(dtInStock.Rows(i)(Year(datOpDate) & "-" & Month(datOpDate) & "-" & Day(datOpDate) & "出")) * G_objService.SB_MyVal(dtInStock.Rows(i)("InItemWeight")) / 1000
                dtInStock.Rows(i)(Year(datOpDate) & "-" & Month(datOpDate) & "-" & Day(datOpDate) & "存") = G_objService.SB_MyVal(dtInStock.Rows(i)(Year(datOpDate) & "-" & Month(datOpDate) & "-" & Day(datOpDate) & "存")) * G_objService.SB_MyVal(dtInStock.Rows(i)("InItemWeight")) / 1000
            Next k
        Next i

        Return dtInStock
    End Function

    '入库情况分析。
    Public Function WMSDateInStockItemVOL(ByVal bReCaculate As Boolean, ByVal dtDateFrom As Date, ByVal dtDateTo As Date, ByVal strAttSQLIn As String, ByVal strAttSQLOut As String) As DataTable
        Dim i As Integer, k As Integer
        Dim dtInStock As DataTable
        Dim datStockDate As Date

        ' Converts the per-receipt-line table to volume using the line's own InItemVolumn field
        ' rather than the material's VOLCount, which that table keeps in MatVolumn.
        dtInStock = WMSDateInStockItemQty(bReCaculate, dtDateFrom, dtDateTo, strAttSQLIn, strAttSQLOut)
        If dtInStock Is Nothing Then Return Nothing

        For i = 0 To dtInStock.Rows.Count - 1
            datStockDate = DateAdd(DateInterval.Day, -1, dtDateFrom)
            ' The opening cell and every period day's cells become quantity × InItemVolumn rounded
            ' to three decimals, so 7 units at 0.125 give 0.875.
            dtInStock.Rows(i)(Year(datStockDate) & "-" & Month(datStockDate) & "-" & Day(datStockDate) & "存") = Math.Round(G_objService.SB_MyVal(dtInStock.Rows(i)(Year(datStockDate) & "-" & Month(datStockDate) & "-" & Day(datStockDate) & "存")) * G_objService.SB_MyVal(dtInStock.Rows(i)("InItemVolumn")), 3)
            For k = 0 To DateDiff("d", dtDateFrom, dtDateTo)
                Dim datOpDate As Date
                datStockDate = DateAdd(DateInterval.Day, k - 1, dtDateFrom)
                datOpDate = DateAdd(DateInterval.Day, k, dtDateFrom)
                dtInStock.Rows(i)(Year(datOpDate) & "-" & Month(datOpDate) & "-" & Day(datOpDate) & "进") = Math.Round(G_objService.SB_MyVal(dtInStock.Rows(i)(Year(datOpDate) & "-" & Month(datOpDate) & "-" & Day(datOpDate) & "进")) * G_objService.SB_MyVal(dtInStock.Rows(i)("InItemVolumn")), 3)
                dtInStock.Rows(i)(Year(datOpDate) & "-" & Month(datOpDate) & "-" & Day(datOpDate) & "出") = Math.Round(G_objService.SB_MyVal(dtInStock.Rows(i)(Year(datOpDate) & "-" & Month(datOpDate) & "-" & Day(datOpDate) & "出")) * G_objService.SB_MyVal(dtInStock.Rows(i)("InItemVolumn")), 3)
                dtInStock.Rows(i)(Year(datOpDate) & "-" & Month(datOpDate) & "-" & Day(datOpDate) & "存") = Math.Round(G_objService.SB_MyVal(dtInStock.Rows(i)(Year(datOpDate) & "-" & Month(datOpDate) & "-" & Day(datOpDate) & "存")) * G_objService.SB_MyVal(dtInStock.Rows(i)("InItemVolumn")), 3)
            Next k
        Next i

        Return dtInStock
    End Function

    '入库情况分析。
    Public Function WMSDateInStockItemPallet(ByVal bReCaculate As Boolean, ByVal dtDateFrom As Date, ByVal dtDateTo As Date, ByVal strAttSQLIn As String, ByVal strAttSQLOut As String) As DataTable
        Dim i As Integer, k As Integer
        Dim dtInStock As DataTable
        Dim datStockDate As Date
        Dim deAmount As Decimal
        Dim deNewAmount As Decimal

        ' Converts only the period day cells of the per-receipt-line table to pallets; the opening
        ' column stays in units. InItemPCSPerPallet here is the value WMSDateInStockItemQty copied
        ' from each receipt line, and rows where it is not positive are left unchanged.
        dtInStock = WMSDateInStockItemQty(bReCaculate, dtDateFrom, dtDateTo, strAttSQLIn, strAttSQLOut)
        If dtInStock Is Nothing Then Return Nothing

        For i = 0 To dtInStock.Rows.Count - 1
            For k = 0 To DateDiff("d", dtDateFrom, dtDateTo)
                Dim datOpDate As Date, datOpStockDate As Date
                datOpStockDate = DateAdd(DateInterval.Day, k - 1, dtDateFrom)
                datOpDate = DateAdd(DateInterval.Day, k, dtDateFrom)
                deAmount = G_objService.SB_MyVal(dtInStock.Rows(i)("InItemPCSPerPallet"))
                If deAmount > 0 Then
                    deNewAmount = G_objService.SB_MyVal(dtInStock.Rows(i)(Year(datOpDate) & "-" & Month(datOpDate) & "-" & Day(datOpDate) & "进"))
                    ' Int(q / n + 1) rounds up the same way as Int(q / n) + 1 in the summed
                    ' version. For example, 25 pieces at 12 per pallet give Int(3.08...) = 3
                    ' pallets, while 24 divide evenly to 2.
                    If deNewAmount Mod deAmount = 0 Then
                        dtInStock.Rows(i)(Year(datOpDate) & "-" & Month(datOpDate) & "-" & Day(datOpDate) & "进") = Int(deNewAmount / deAmount)
                    Else
                        dtInStock.Rows(i)(Year(datOpDate) & "-" & Month(datOpDate) & "-" & Day(datOpDate) & "进") = Int(deNewAmount / deAmount + 1)
                    End If

                    deNewAmount = G_objService.SB_MyVal(dtInStock.Rows(i)(Year(datOpDate) & "-" & Month(datOpDate) & "-" & Day(datOpDate) & "出"))
                    If deNewAmount Mod deAmount = 0 Then
                        dtInStock.Rows(i)(Year(datOpDate) & "-" & Month(datOpDate) & "-" & Day(datOpDate) & "出") = Int(deNewAmount / deAmount)
                    Else
                        dtInStock.Rows(i)(Year(datOpDate) & "-" & Month(datOpDate) & "-" & Day(datOpDate) & "出") = Int(deNewAmount / deAmount + 1)
                    End If

                    deNewAmount = G_objService.SB_MyVal(dtInStock.Rows(i)(Year(datOpDate) & "-" & Month(datOpDate) & "-" & Day(datOpDate) & "存"))
                    If deNewAmount Mod deAmount = 0 Then
                        dtInStock.Rows(i)(Year(datOpDate) & "-" & Month(datOpDate) & "-" & Day(datOpDate) & "存") = Int(deNewAmount / deAmount)
                    Else
                        dtInStock.Rows(i)(Year(datOpDate) & "-" & Month(datOpDate) & "-" & Day(datOpDate) & "存") = Int(deNewAmount / deAmount + 1)
                    End If
                End If
            Next k
        Next i

        Return dtInStock
    End Function
    '入库情况分析。
    Public Function WMSDateInStockItemQty(ByVal bReCaculate As Boolean, ByVal dtDateFrom As Date, ByVal dtDateTo As Date, ByVal strAttSQLIn As String, ByVal strAttSQLOut As String) As DataTable
        ' Produces one row per receipt line (InItemID) that either still had stock before
        ' dtDateFrom or was received within the range. Each row carries identifiers, fee dates,
        ' the opening stock and the per-day in, out and running stock. Unlike the summed version,
        ' it adds no totals or averages and keeps rows whose days are all empty. On any exception
        ' it logs the error and returns Nothing.
        Dim i As Integer, k As Integer
        Dim dtInStock As DataTable
        Dim drInStock As DataRow
        Dim rdoInStock As ADODB.Recordset
        Dim strSQL As String, strItemID As String, datStockDate As Date, tmpCurrentDate As Date, tmpPreBillDate As Date
        Dim bStayAll As Boolean


        strSQL = ""
        dtInStock = New DataTable
        bStayAll = False
        '创建表头
        dtInStock.Columns.Add("InItemID", System.Type.GetType("System.String"))
        dtInStock.Columns.Add("InMainID", System.Type.GetType("System.String"))
        dtInStock.Columns.Add("OrderBillID", System.Type.GetType("System.String"))
        dtInStock.Columns.Add("InFeeGrpNo", System.Type.GetType("System.String"))
        dtInStock.Columns.Add("InCostGrpNo", System.Type.GetType("System.String"))
        dtInStock.Columns.Add("CustomerNo", System.Type.GetType("System.String"))
        dtInStock.Columns.Add("WareHouseNo", System.Type.GetType("System.String"))
        dtInStock.Columns.Add("InItemCargoNo", System.Type.GetType("System.String"))
        dtInStock.Columns.Add("InMainFlowNo", System.Type.GetType("System.String"))

        dtInStock.Columns.Add("WareHouseName", System.Type.GetType("System.String"))
        dtInStock.Columns.Add("CustomerName", System.Type.GetType("System.String"))
        dtInStock.Columns.Add("MaterialName", System.Type.GetType("System.String"))
        dtInStock.Columns.Add("InItemStyleNo", System.Type.GetType("System.String"))
        dtInStock.Columns.Add("InItemCodeNo", System.Type.GetType("System.String"))
        dtInStock.Columns.Add("InItemMatch1No", System.Type.GetType("System.String"))
        dtInStock.Columns.Add("InItemMatch2No", System.Type.GetType("System.String"))
        dtInStock.Columns.Add("InItemMatch3No", System.Type.GetType("System.String"))
        dtInStock.Columns.Add("CustomerCode", System.Type.GetType("System.String"))

        dtInStock.Columns.Add("InMainDate", System.Type.GetType("System.String"))
        dtInStock.Columns.Add("FeeStkInDate", System.Type.GetType("System.String"))
        dtInStock.Columns.Add("FeeBeginDate", System.Type.GetType("System.String"))

        dtInStock.Columns.Add("InItemQty", System.Type.GetType("System.String"))
        dtInStock.Columns.Add("InItemWeight", System.Type.GetType("System.String"))
        dtInStock.Columns.Add("InItemVolumn", System.Type.GetType("System.String"))
        dtInStock.Columns.Add("MatWeight", System.Type.GetType("System.String"))
        dtInStock.Columns.Add("MatVolumn", System.Type.GetType("System.String"))
        dtInStock.Columns.Add("InItemPCSPerPallet", System.Type.GetType("System.String"))
        dtInStock.Columns.Add("OverDate", System.Type.GetType("System.String"))

        dtInStock.Columns.Add("FeeDbtCutDate", System.Type.GetType("System.String"))
        dtInStock.Columns.Add("FeeCdtCutDate", System.Type.GetType("System.String"))

        '期初存货(前一天)

        datStockDate = DateAdd("d", -1, dtDateFrom)
        ' The opening column for the day before dtDateFrom comes before the day triples so the
        ' running-stock loop can read it as day k = 0's previous day.
        dtInStock.Columns.Add(Year(datStockDate) & "-" & Month(datStockDate) & "-" & Day(datStockDate) & "存", System.Type.GetType("System.String"))
        Try
            '创建表头
            i = 1
            ' Creates the 进, 出, 存 triple for each day from dtDateFrom to dtDateTo inclusive, with
            ' the same unpadded naming that every lookup below rebuilds.
            For i = 0 To DateDiff("d", dtDateFrom, dtDateTo)   '指定计算出总天数开始时期
                tmpCurrentDate = DateAdd(DateInterval.Day, i, dtDateFrom)
                dtInStock.Columns.Add(Year(tmpCurrentDate) & "-" & Month(tmpCurrentDate) & "-" & Day(tmpCurrentDate) & "进", System.Type.GetType("System.String"))
                dtInStock.Columns.Add(Year(tmpCurrentDate) & "-" & Month(tmpCurrentDate) & "-" & Day(tmpCurrentDate) & "出", System.Type.GetType("System.String"))
                dtInStock.Columns.Add(Year(tmpCurrentDate) & "-" & Month(tmpCurrentDate) & "-" & Day(tmpCurrentDate) & "存", System.Type.GetType("System.String"))
            Next i

            '如果需要重新计算
            If bReCaculate = True Then
                '更新出库日期前库存数量
                strSQL = "Update WMSInItem Set InItemOutDateQty=ISNULL((Select SUM(OutItemQty) From WMSOutItem,WMSOutMain Where WMSOutItem.OutMainID=WMSOutMain.OutMainID And WMSOutItem.InItemID =WMSInItem.InItemID And WMSOutMain.OutMainDate<'" & G_objService.GetShowDate(dtDateFrom) & "'),0) "
                G_objService.DB_ExecUpdateSQL(strSQL, False)

            End If

            '期初存货  
            strSQL = "SELECT  InItemQty,(InItemQty-InItemOutDateQty) AS InventoryQty,InItemWeight,InItemPCSPerPallet,InItemVolumn,InItemStyleNo,InItemCodeNo,InItemMatch1No,InItemMatch2No,InItemMatch3No,WTCount,VOLCount,"
            strSQL = strSQL & " WMSInItem.InItemID,WMSInMain.InMainID,WMSInMain.OrderBillID,WMSInMain.InFeeGrpNo,InCostGrpNo,InItemCargoNo,InCustomerNo,WMSInMain.WareHouseNo,InMainDate,FeeBeginDate,OverDate,InMainFlowNo,CustomerCode,InCustomerNo.ObjectNameC AS CustomerName,WMSInMStkN.ObjectNameC AS StockName,WMSItCNo.MaterialNameC,"
            strSQL = strSQL & " WMSInItem.FeeStkInDate,WMSInItem.FeeDbtCutDate,WMSInItem.FeeCdtCutDate"
            strSQL = strSQL & " FROM WMSInItem,WMSInMain,MTObject As WMSInMStkN,MTObject As InCustomerNo,MTMaterial As WMSItCNo,WMSMTPackage WHERE WMSInMain.WareHouseNo *= WMSInMStkN.ObjectNo AND WMSInMain.InCustomerNo *= InCustomerNo.ObjectNo AND WMSInItem.InItemCargoNo = WMSItCNo.MaterialNo AND  WMSInItem.InMainID=WMSInMain.InMainID And WMSItCNo.WMSPackageID*=WMSMTPackage.WMSPackageID"
            strSQL = strSQL & " And WMSInMain.ConfirmFlag=1 AND WMSInMain.WMSInnerType=10 And InMainDate<'" & G_objService.GetShowDate(dtDateFrom) & "'"
            strSQL = strSQL & " And ((InItemQty-InItemOutDateQty)>0)"
            strSQL = strSQL & strAttSQLIn
            strSQL = strSQL & " Order By WMSInItem.InItemID"
            rdoInStock = G_objService.DB_ExecSelectSQL(strSQL, False)
            Do While rdoInStock.EOF = False
                ' The remaining quantity is checked again in code, so a row is added only when
                ' SB_MyVal of InventoryQty is positive.
                If G_objService.SB_MyVal(rdoInStock.Fields("InventoryQty").Value) > 0 Then
                    drInStock = dtInStock.NewRow

                    drInStock("InItemID") = G_objService.SB_MyTrim(rdoInStock.Fields("InItemID").Value)

                    drInStock("InMainID") = G_objService.SB_MyTrim(rdoInStock.Fields("InMainID").Value)
                    drInStock("OrderBillID") = G_objService.SB_MyTrim(rdoInStock.Fields("OrderBillID").Value)
                    drInStock("InFeeGrpNo") = G_objService.SB_MyTrim(rdoInStock.Fields("InFeeGrpNo").Value)
                    drInStock("InCostGrpNo") = G_objService.SB_MyTrim(rdoInStock.Fields("InCostGrpNo").Value)
                    drInStock("CustomerNo") = G_objService.SB_MyTrim(rdoInStock.Fields("InCustomerNo").Value)
                    drInStock("WareHouseNo") = G_objService.SB_MyTrim(rdoInStock.Fields("WareHouseNo").Value)
                    drInStock("InItemCargoNo") = G_objService.SB_MyTrim(rdoInStock.Fields("InItemCargoNo").Value)
                    drInStock("InMainFlowNo") = G_objService.SB_MyTrim(rdoInStock.Fields("InMainFlowNo").Value)
                    drInStock("WareHouseName") = G_objService.SB_MyTrim(rdoInStock.Fields("StockName").Value)
                    drInStock("CustomerName") = G_objService.SB_MyTrim(rdoInStock.Fields("CustomerName").Value)
                    drInStock("MaterialName") = G_objService.SB_MyTrim(rdoInStock.Fields("MaterialNameC").Value)
                    drInStock("InItemStyleNo") = G_objService.SB_MyTrim(rdoInStock.Fields("InItemStyleNo").Value)
                    drInStock("InItemCodeNo") = G_objService.SB_MyTrim(rdoInStock.Fields("InItemCodeNo").Value)
                    drInStock("InItemMatch1No") = G_objService.SB_MyTrim(rdoInStock.Fields("InItemMatch1No").Value)
                    drInStock("InItemMatch2No") = G_objService.SB_MyTrim(rdoInStock.Fields("InItemMatch2No").Value)
                    drInStock("InItemMatch3No") = G_objService.SB_MyTrim(rdoInStock.Fields("InItemMatch3No").Value)
                    drInStock("CustomerCode") = G_objService.SB_MyTrim(rdoInStock.Fields("CustomerCode").Value)
                    drInStock("InMainDate") = G_objService.GetShowDate(rdoInStock.Fields("InMainDate").Value)
                    drInStock("FeeBeginDate") = G_objService.GetShowDate(rdoInStock.Fields("FeeBeginDate").Value)

                    ' InItemQty keeps the whole received quantity, while the opening cell below
                    ' gets only what remained before dtDateFrom.
                    drInStock("InItemQty") = G_objService.SB_MyVal(rdoInStock.Fields("InItemQty").Value)
                    drInStock("InItemWeight") = G_objService.SB_MyTrim(rdoInStock.Fields("InItemWeight").Value)
                    drInStock("InItemVolumn") = G_objService.SB_MyTrim(rdoInStock.Fields("InItemVolumn").Value)
                    drInStock("InItemPCSPerPallet") = G_objService.SB_MyTrim(rdoInStock.Fields("InItemPCSPerPallet").Value)
                    drInStock("MatWeight") = G_objService.SB_MyTrim(rdoInStock.Fields("WTCount").Value)
                    drInStock("MatVolumn") = G_objService.SB_MyTrim(rdoInStock.Fields("VOLCount").Value)
                    drInStock("OverDate") = G_objService.GetShowDate(rdoInStock.Fields("OverDate").Value)
                    drInStock("FeeStkInDate") = G_objService.GetShowDate(rdoInStock.Fields("FeeStkInDate").Value)
                    drInStock("FeeDbtCutDate") = G_objService.GetShowDate(rdoInStock.Fields("FeeDbtCutDate").Value)
                    drInStock("FeeCdtCutDate") = G_objService.GetShowDate(rdoInStock.Fields("FeeCdtCutDate").Value)

                    ' Only the opening cell gets a quantity here. The running-stock loop carries
                    ' it forward through the days.
                    drInStock(Year(datStockDate) & "-" & Month(datStockDate) & "-" & Day(datStockDate) & "存") = G_objService.SB_MyVal(rdoInStock.Fields("InventoryQty").Value)

                    dtInStock.Rows.Add(drInStock)
                End If
                rdoInStock.MoveNext()
            Loop

            '出库前入库 获得入库日期在统计开始日期以前的商品。
            strSQL = "SELECT  InItemQty,InItemWeight,InItemPCSPerPallet,InItemVolumn,InItemStyleNo,InItemCodeNo,InItemMatch1No,InItemMatch2No,InItemMatch3No,WTCount,VOLCount,"
            strSQL = strSQL & " WMSInItem.InItemID,WMSInMain.InMainID,WMSInMain.OrderBillID,WMSInMain.InFeeGrpNo,InCostGrpNo,InItemCargoNo,InCustomerNo,WMSInMain.WareHouseNo,InMainDate,FeeBeginDate,OverDate,InMainFlowNo,CustomerCode,InCustomerNo.ObjectNameC AS CustomerName,WMSInMStkN.ObjectNameC AS StockName,WMSItCNo.MaterialNameC,"
            strSQL = strSQL & " WMSInItem.FeeStkInDate,WMSInItem.FeeDbtCutDate,WMSInItem.FeeCdtCutDate"
            strSQL = strSQL & " FROM WMSInItem,WMSInMain,MTObject As WMSInMStkN,MTObject As InCustomerNo,MTMaterial As WMSItCNo,WMSMTPackage WHERE WMSInMain.WareHouseNo *= WMSInMStkN.ObjectNo AND WMSInMain.InCustomerNo *= InCustomerNo.ObjectNo AND WMSInItem.InItemCargoNo = WMSItCNo.MaterialNo AND  WMSInItem.InMainID=WMSInMain.InMainID And WMSItCNo.WMSPackageID*=WMSMTPackage.WMSPackageID AND WMSInMain.ConfirmFlag=1 And InMainDate>='" & G_objService.GetShowDate(dtDateFrom) & "'And InMainDate<'" & G_objService.GetShowDate(DateAdd(DateInterval.Day, 1, dtDateTo)) & "'"
            strSQL = strSQL & strAttSQLIn
            strSQL = strSQL & " Order By WMSInItem.InItemID"
            rdoInStock = G_objService.DB_ExecSelectSQL(strSQL, False)
            Do While rdoInStock.EOF = False

                drInStock = dtInStock.NewRow

                drInStock("InItemID") = G_objService.SB_MyTrim(rdoInStock.Fields("InItemID").Value)

                drInStock("InMainID") = G_objService.SB_MyTrim(rdoInStock.Fields("InMainID").Value)
                drInStock("OrderBillID") = G_objService.SB_MyTrim(rdoInStock.Fields("OrderBillID").Value)
                drInStock("InFeeGrpNo") = G_objService.SB_MyTrim(rdoInStock.Fields("InFeeGrpNo").Value)
                drInStock("InCostGrpNo") = G_objService.SB_MyTrim(rdoInStock.Fields("InCostGrpNo").Value)
                drInStock("CustomerNo") = G_objService.SB_MyTrim(rdoInStock.Fields("InCustomerNo").Value)
                drInStock("WareHouseNo") = G_objService.SB_MyTrim(rdoInStock.Fields("WareHouseNo").Value)
                drInStock("InItemCargoNo") = G_objService.SB_MyTrim(rdoInStock.Fields("InItemCargoNo").Value)
                drInStock("InMainFlowNo") = G_objService.SB_MyTrim(rdoInStock.Fields("InMainFlowNo").Value)

                drInStock("WareHouseName") = G_objService.SB_MyTrim(rdoInStock.Fields("StockName").Value)
                drInStock("CustomerName") = G_objService.SB_MyTrim(rdoInStock.Fields("CustomerName").Value)
                drInStock("MaterialName") = G_objService.SB_MyTrim(rdoInStock.Fields("MaterialNameC").Value)
                drInStock("InItemStyleNo") = G_objService.SB_MyTrim(rdoInStock.Fields("InItemStyleNo").Value)
                drInStock("InItemCodeNo") = G_objService.SB_MyTrim(rdoInStock.Fields("InItemCodeNo").Value)
                drInStock("InItemMatch1No") = G_objService.SB_MyTrim(rdoInStock.Fields("InItemMatch1No").Value)
                drInStock("InItemMatch2No") = G_objService.SB_MyTrim(rdoInStock.Fields("InItemMatch2No").Value)
                drInStock("InItemMatch3No") = G_objService.SB_MyTrim(rdoInStock.Fields("InItemMatch3No").Value)
                drInStock("CustomerCode") = G_objService.SB_MyTrim(rdoInStock.Fields("CustomerCode").Value)

                drInStock("InMainDate") = G_objService.GetShowDate(rdoInStock.Fields("InMainDate").Value)
                drInStock("FeeBeginDate") = G_objService.GetShowDate(rdoInStock.Fields("FeeBeginDate").Value)

                drInStock("InItemQty") = G_objService.SB_MyVal(rdoInStock.Fields("InItemQty").Value)
                drInStock("InItemWeight") = G_objService.SB_MyTrim(rdoInStock.Fields("InItemWeight").Value)
                drInStock("InItemVolumn") = G_objService.SB_MyTrim(rdoInStock.Fields("InItemVolumn").Value)
                drInStock("InItemPCSPerPallet") = G_objService.SB_MyTrim(rdoInStock.Fields("InItemPCSPerPallet").Value)
                drInStock("MatWeight") = G_objService.SB_MyTrim(rdoInStock.Fields("WTCount").Value)
                drInStock("MatVolumn") = G_objService.SB_MyTrim(rdoInStock.Fields("VOLCount").Value)
                ' OverDate is left empty for lines received within the range; opening lines keep
                ' the stored value.
                drInStock("OverDate") = ""
                drInStock("FeeStkInDate") = G_objService.GetShowDate(rdoInStock.Fields("FeeStkInDate").Value)
                drInStock("FeeDbtCutDate") = G_objService.GetShowDate(rdoInStock.Fields("FeeDbtCutDate").Value)
                drInStock("FeeCdtCutDate") = G_objService.GetShowDate(rdoInStock.Fields("FeeCdtCutDate").Value)

                ' The column name comes from the receipt date itself. The query's half-open date
                ' range ensures a matching day column exists.
                drInStock(Year(rdoInStock.Fields("InMainDate").Value) & "-" & Month(rdoInStock.Fields("InMainDate").Value) & "-" & Day(rdoInStock.Fields("InMainDate").Value) & "进") = G_objService.SB_MyVal(rdoInStock.Fields("InItemQty").Value)
                dtInStock.Rows.Add(drInStock)

                rdoInStock.MoveNext()
            Loop
            'sort排序
            dtInStock.DefaultView.Sort = "InItemID ASC"
            ' Rows are sorted by InItemID as text and the table rebuilt in that order because the
            ' issue loop finds each line by binary search. Text order puts '10' before '9', and
            ' the search also compares text, so the two agree for digit-only IDs.
            dtInStock = dtInStock.DefaultView.ToTable
            ' Issues within the range are summed per receipt line and calendar day. CONVERT style
            ' 23 returns the day as yyyy-mm-dd text, which DB_MyDate turns back into a date for
            ' building the column name. Here strAttSQLOut can refer only to WMSOutItem and
            ' WMSOutMain.
            strSQL = "Select WMSOutItem.InItemID,SUM(OutItemQty) AS DayOutQty,CONVERT(varchar(100), OutMainDate, 23) AS MyOutMainDate from WMSOutItem,WMSOutMain Where WMSOutItem.OutMainID=WMSOutMain.OutMainID And OutMainDate>='" & G_objService.GetShowDate(dtDateFrom) & "' And OutMainDate<'" & G_objService.GetShowDate(DateAdd(DateInterval.Day, 1, dtDateTo)) & "'"
            strSQL = strSQL & strAttSQLOut
            strSQL = strSQL & " Group By WMSOutItem.InItemID,CONVERT(varchar(100), OutMainDate, 23)"
            strSQL = strSQL & " Order By WMSOutItem.InItemID"
            rdoInStock = G_objService.DB_ExecSelectSQL(strSQL, False)
            Dim lngItem As Integer, datOut As Date, lngDayIndex As Integer

            Do While rdoInStock.EOF = False
                'sort排序
                datOut = G_objService.DB_MyDate(rdoInStock.Fields("MyOutMainDate").Value)
                ' With three arguments this calls the Integer overload of SubBinSearch, so the
                ' trimmed InItemID is converted to a number and then compared as text again. A
                ' non-numeric ID would fail that conversion and end in the Catch.
                lngDayIndex = SubBinSearch(dtInStock, "InItemID", G_objService.SB_MyTrim(rdoInStock.Fields("InItemID").Value))

                If lngDayIndex >= 0 Then
                    dtInStock.Rows(lngDayIndex)(Year(datOut) & "-" & Month(datOut) & "-" & Day(datOut) & "出") = G_objService.SB_MyVal(dtInStock.Rows(lngDayIndex)(Year(datOut) & "-" & Month(datOut) & "-" & Day(datOut) & "出")) + G_objService.SB_MyVal(rdoInStock.Fields("DayOutQty").Value)
                Else
                    ' Issues against lines that neither query returned are only logged, with the
                    ' ID, day and quantity, and do not change any row.
                    G_objService.Sys_WriteDebug("WMSDateInStockItemQty", "Not in List 计算那天存----InItemID=" & G_objService.SB_MyVal(rdoInStock.Fields("InItemID").Value) & " OutDate=" & datOut.ToString & " Qty=" & G_objService.SB_MyVal(rdoInStock.Fields("DayOutQty").Value))
                End If
                rdoInStock.MoveNext()
            Loop
            'sort排序
            For i = 0 To dtInStock.Rows.Count - 1
                ' Running stock for each receipt line: a day's 存 = the previous day's 存 + that
                ' day's 进 − 出, starting from the opening column. For example, a line received as
                ' 30 on day one with 10 issued the next day shows 30 and then 20. The days must be
                ' walked in ascending order.
                For k = 0 To DateDiff("d", dtDateFrom, dtDateTo)
                    Dim datOpDate As Date, datOpStockDate As Date
                    datOpStockDate = DateAdd(DateInterval.Day, k - 1, dtDateFrom)
                    datOpDate = DateAdd(DateInterval.Day, k, dtDateFrom)
                    dtInStock.Rows(i)(Year(datOpDate) & "-" & Month(datOpDate) & "-" & Day(datOpDate) & "存") = G_objService.SB_MyVal(dtInStock.Rows(i)(Year(datOpStockDate) & "-" & Month(datOpStockDate) & "-" & Day(datOpStockDate) & "存")) + G_objService.SB_MyVal(dtInStock.Rows(i)(Year(datOpDate) & "-" & Month(datOpDate) & "-" & Day(datOpDate) & "进")) - G_objService.SB_MyVal(dtInStock.Rows(i)(Year(datOpDate) & "-" & Month(datOpDate) & "-" & Day(datOpDate) & "出"))

                Next k

            Next i

            Return dtInStock
        Catch ex As Exception
            ' The log entry uses the name WMSAnalysis_WMSDayOutStock rather than this function's
            ' name, which matters when searching the debug log.
            G_objService.Sys_WriteDebug("WMSAnalysis_WMSDayOutStock", ex.ToString)
            Return Nothing
        End Try
    End Function
    '入库 出库比
    Public Function WMSDayInStockTotalPalletByInOut(ByVal bReCaculate As Boolean, ByVal dtDateFrom As Date, ByVal dtDateTo As Date, ByVal strAttSQLIn As String, ByVal strAttSQLOut As String) As DataTable
        '    计算《客户凭证》
        Dim bFind As Boolean, datStockDate As Date
        ' Builds a pallet table per customer and warehouse from the pallet counts stored on
        ' receipt and issue headers, InMainPalletCount and OutMainPalletCount. bReCaculate is not
        ' read. Rows are matched on CustomerNo plus WareHouseNo by linear search, so the cost
        ' grows with table rows times result rows.
        Dim i As Integer, k As Integer
        Dim dtInList As DataTable
        Dim drInList As DataRow
        Dim rdoInStock As ADODB.Recordset
        Dim strSQL As String
        '    先计算出期初存货、入库数量、出库数量、入出比、库存比
        Dim strFldGroup1 As String
        Dim strFldGroup2 As String
        Dim lngWHIdx As Integer, datOp As Date
        Dim i1 As Integer, i2 As Integer, datTmp As Date, datTmp1 As Date
        strSQL = "": dtInList = New DataTable: bFind = False

        dtInList.Columns.Add("CustomerNo", System.Type.GetType("System.String"))
        dtInList.Columns.Add("WareHouseNo", System.Type.GetType("System.String"))
        dtInList.Columns.Add("WareHouseName", System.Type.GetType("System.String"))
        dtInList.Columns.Add("CustomerName", System.Type.GetType("System.String"))
        ' The opening column for the day before dtDateFrom is created before any day columns, so
        ' it comes right after the four name columns.
        datStockDate = DateAdd("d", -1, dtDateFrom)
        dtInList.Columns.Add(Year(datStockDate) & "-" & Month(datStockDate) & "-" & Day(datStockDate) & "存", System.Type.GetType("System.String"))
        Try
            ''各个分子
            strFldGroup1 = " Group By WMSInMain.WareHouseNo,WMSInMStkN.ObjectNameC,WMSInMain.InCustomerNo,InCustomerNo.ObjectnameC"
            strFldGroup2 = " Group By WMSOutMain.WareHouseNo,WMSOutMStkN.ObjectNameC,WMSOutMain.OutCustomerNo,OutCustomerNo.ObjectnameC"
            ''各个种类存货增加到DATATABLE中
            ''同一个商品
            strSQL = "Select Sum(InMainPalletCount) AS KCInventoryQty,WMSInMain.WareHouseNo,WMSInMStkN.ObjectnameC as WareHouseNameC,WMSInMain.InCustomerNo,InCustomerNo.ObjectnameC as CustomernameC "
            ' Opening pallets start as the sum of confirmed receipt pallets dated before
            ' dtDateFrom, giving one row per customer and warehouse. The next query then subtracts
            ' the pallets issued before the same date.
            strSQL = strSQL & " From WMSInMain,MTObject As WMSInMStkN,MTObject As InCustomerNo"
            strSQL = strSQL & " Where WMSInMain.ConFirmFlag=1 And WMSInMain.WareHouseNo *= WMSInMStkN.ObjectNo And WMSInMain.InCustomerNo *= InCustomerNo.ObjectNo "
            strSQL = strSQL & " And WMSInMain.InMainDate<'" & G_objService.GetShowDate(dtDateFrom) & "'"
            strSQL = strSQL & strAttSQLIn
            strSQL = strSQL & strFldGroup1
            rdoInStock = G_objService.DB_ExecSelectSQL(strSQL, False)
            Do While rdoInStock.EOF = False
                drInList = dtInList.NewRow
                drInList("CustomerNo") = G_objService.SB_MyTrim(rdoInStock.Fields("InCustomerNo").Value)
                drInList("WareHouseNo") = G_objService.SB_MyTrim(rdoInStock.Fields("WareHouseNo").Value)
                drInList("WareHouseName") = G_objService.SB_MyTrim(rdoInStock.Fields("WareHouseNameC").Value)
                drInList("CustomerName") = G_objService.SB_MyTrim(rdoInStock.Fields("CustomernameC").Value)
                drInList(Year(datStockDate) & "-" & Month(datStockDate) & "-" & Day(datStockDate) & "存") = G_objService.SB_MyVal(rdoInStock.Fields("KCInventoryQty").Value)

                dtInList.Rows.Add(drInList)
                rdoInStock.MoveNext()
            Loop
            ' Earlier issue pallets are summed per customer and warehouse and subtracted from the
            ' matching row's opening cell, so 40 pallets in and 25 out before the start leave 15.
            ' Issues with no matching receipt row are logged and do not create rows.
            strSQL = "Select Sum(OutMainPalletCount) AS OutInventoryQty,WMSOutMain.WareHouseNo,WMSOutMStkN.ObjectnameC as WareHouseNameC,WMSOutMain.OutCustomerNo,OutCustomerNo.ObjectnameC as CustomernameC "
            strSQL = strSQL & " From WMSOutMain,MTObject As WMSOutMStkN,MTObject As OutCustomerNo"
            strSQL = strSQL & " Where WMSOutMain.WareHouseNo *= WMSOutMStkN.ObjectNo And WMSOutMain.OutCustomerNo *= OutCustomerNo.ObjectNo"
            strSQL = strSQL & " And WMSOutMain.OutMainDate<'" & G_objService.GetShowDate(dtDateFrom) & "'"
            strSQL = strSQL & strAttSQLOut
            strSQL = strSQL & strFldGroup2
            rdoInStock = G_objService.DB_ExecSelectSQL(strSQL, False)
            Do While rdoInStock.EOF = False
                bFind = False
                For i1 = 0 To dtInList.Rows.Count - 1
                    If dtInList.Rows(i1)("CustomerNo") = G_objService.SB_MyTrim(rdoInStock.Fields("OutCustomerNo").Value) And dtInList.Rows(i1)("WareHouseNo") = G_objService.SB_MyTrim(rdoInStock.Fields("WareHouseNo").Value) Then
                        dtInList.Rows(i1)(Year(datStockDate) & "-" & Month(datStockDate) & "-" & Day(datStockDate) & "存") = G_objService.SB_MyVal(dtInList.Rows(i1)(Year(datStockDate) & "-" & Month(datStockDate) & "-" & Day(datStockDate) & "存")) - G_objService.SB_MyTrim(rdoInStock.Fields("OutInventoryQty").Value)
                        bFind = True
                        Exit For
                    End If
                Next i1
                If bFind = False Then
                    G_objService.Sys_WriteDebug("WMSDayInStockAllPallet", "Not in List 出库数量" & G_objService.SB_MyVal(rdoInStock.Fields("OutInventoryQty").Value))
                End If
                rdoInStock.MoveNext()
            Loop

            '增加进出货日列
            For i1 = 0 To DateDiff("d", dtDateFrom, dtDateTo)
                datTmp = DateAdd(DateInterval.Day, i1, dtDateFrom)
                dtInList.Columns.Add(Year(datTmp) & "-" & Month(datTmp) & "-" & Day(datTmp) & "进", System.Type.GetType("System.String"))
                dtInList.Columns.Add(Year(datTmp) & "-" & Month(datTmp) & "-" & Day(datTmp) & "出", System.Type.GetType("System.String"))
                dtInList.Columns.Add(Year(datTmp) & "-" & Month(datTmp) & "-" & Day(datTmp) & "存", System.Type.GetType("System.String"))
            Next i1
            '计算入库数量，累加
            strSQL = " Select Year(InMainDate) as GYear,Month(InMainDate)as GMonth,Day(InMainDate)as GDay,WMSInMain.WareHouseNo,WMSInMStkN.ObjectnameC as WareHouseNameC,WMSInMain.InCustomerNo,InCustomerNo.ObjectnameC as CustomernameC,Sum(InMainPalletCount) As InInventoryQty"
            ' Reads period receipt pallets per customer, warehouse and day. The value is assigned
            ' to the day's 进 cell rather than added, so a day's figure must arrive in one result
            ' row. A pair with no opening row gets a new row here, with no opening value.
            strSQL = strSQL & " from WMSInMain,MTObject As WMSInMStkN,MTObject As InCustomerNo"
            strSQL = strSQL & " Where WMSInMain.ConFirmFlag=1 And WMSInMain.WareHouseNo *= WMSInMStkN.ObjectNo And WMSInMain.InCustomerNo *= InCustomerNo.ObjectNo"
            strSQL = strSQL & strAttSQLIn
            strSQL = strSQL & " And WMSInMain.InMainDate>='" & G_objService.GetShowDate(dtDateFrom) & "' and WMSInMain.InMainDate<'" & G_objService.GetShowDate(DateAdd(DateInterval.Day, 1, dtDateTo)) & "'"
            strSQL = strSQL & strFldGroup1 & ",Year(InMainDate),Month(InMainDate),Day(InMainDate)"
            strSQL = strSQL & " Order By WMSInMain.WareHouseNo,WMSInMain.InCustomerNo,GYear,GMonth,GDay"
            rdoInStock = G_objService.DB_ExecSelectSQL(strSQL, False)
            Do While rdoInStock.EOF = False
                bFind = False
                For i1 = 0 To dtInList.Rows.Count - 1
                    If dtInList.Rows(i1)("CustomerNo") = G_objService.SB_MyTrim(rdoInStock.Fields("InCustomerNo").Value) And dtInList.Rows(i1)("WareHouseNo") = G_objService.SB_MyTrim(rdoInStock.Fields("WareHouseNo").Value) Then
                        dtInList.Rows(i1)(G_objService.SB_MyTrim(rdoInStock.Fields("GYear").Value) & "-" & G_objService.SB_MyTrim(rdoInStock.Fields("GMonth").Value) & "-" & G_objService.SB_MyTrim(rdoInStock.Fields("GDay").Value) & "进") = G_objService.SB_MyTrim(rdoInStock.Fields("InInventoryQty").Value)
                        bFind = True
                        Exit For
                    End If
                Next i1
                If bFind = False Then
                    drInList = dtInList.NewRow

                    drInList("CustomerNo") = G_objService.SB_MyTrim(rdoInStock.Fields("InCustomerNo").Value)
                    drInList("WareHouseNo") = G_objService.SB_MyTrim(rdoInStock.Fields("WareHouseNo").Value)
                    drInList("WareHouseName") = G_objService.SB_MyTrim(rdoInStock.Fields("WareHouseNameC").Value)
                    drInList("CustomerName") = G_objService.SB_MyTrim(rdoInStock.Fields("CustomernameC").Value)
                    drInList(G_objService.SB_MyTrim(rdoInStock.Fields("GYear").Value) & "-" & G_objService.SB_MyTrim(rdoInStock.Fields("GMonth").Value) & "-" & G_objService.SB_MyTrim(rdoInStock.Fields("GDay").Value) & "进") = G_objService.SB_MyVal(rdoInStock.Fields("InInventoryQty").Value)

                    dtInList.Rows.Add(drInList)
                End If
                rdoInStock.MoveNext()
            Loop

            '计算出库
            strSQL = "Select Year(OutMainDate) as Gyear,Month(OutMainDate)as GMonth,Day(OutMainDate)as GDay,WMSOutMain.WareHouseNo,WMSOutMStkN.ObjectnameC as WareHouseNameC,WMSOutMain.OutCustomerNo,OutCustomerNo.ObjectnameC as CustomernameC,Sum(OutMainPalletCount) As OutInventoryQty"
            ' Period issue pallets per customer, warehouse and day are assigned to the 出 cell.
            ' Pairs without a row are only logged, so issues never add rows.
            strSQL = strSQL & " from WMSOutMain,MTObject As WMSOutMStkN,MTObject As OutCustomerNo"
            strSQL = strSQL & " Where WMSOutMain.WareHouseNo *= WMSOutMStkN.ObjectNo And WMSOutMain.OutCustomerNo *= OutCustomerNo.ObjectNo"
            strSQL = strSQL & strAttSQLOut
            strSQL = strSQL & " And WMSOutMain.OutMainDate>='" & G_objService.GetShowDate(dtDateFrom) & "' and WMSOutMain.OutMainDate<'" & G_objService.GetShowDate(DateAdd(DateInterval.Day, 1, dtDateTo)) & "'"
            strSQL = strSQL & strFldGroup2 & ",Year(OutMainDate),Month(OutMainDate),Day(OutMainDate)"
            strSQL = strSQL & " Order By WMSOutMain.WareHouseNo,WMSOutMain.OutCustomerNo,GYear,GMonth,GDay"
            rdoInStock = G_objService.DB_ExecSelectSQL(strSQL, False)
            Do While rdoInStock.EOF = False
                bFind = False
                For i1 = 0 To dtInList.Rows.Count - 1
                    If dtInList.Rows(i1)("CustomerNo") = G_objService.SB_MyTrim(rdoInStock.Fields("OutCustomerNo").Value) And dtInList.Rows(i1)("WareHouseNo") = G_objService.SB_MyTrim(rdoInStock.Fields("WareHouseNo").Value) Then
                        dtInList.Rows(i1)(G_objService.SB_MyTrim(rdoInStock.Fields("GYear").Value) & "-" & G_objService.SB_MyTrim(rdoInStock.Fields("GMonth").Value) & "-" & G_objService.SB_MyTrim(rdoInStock.Fields("GDay").Value) & "出") = G_objService.SB_MyTrim(rdoInStock.Fields("OutInventoryQty").Value)
                        bFind = True
                        Exit For
                    End If
                Next i1
                If bFind = False Then
                    G_objService.Sys_WriteDebug("WMSDayInStockAllPallet", "Not in List 出库数量" & G_objService.SB_MyVal(rdoInStock.Fields("OutInventoryQty").Value))
                End If
                rdoInStock.MoveNext()
            Loop
            For i1 = 0 To dtInList.Rows.Count - 1
                dtInList.Rows(i1)(Year(dtDateFrom) & "-" & Month(dtDateFrom) & "-" & Day(dtDateFrom) & "存") = G_objService.SB_MyVal(dtInList.Rows(i1)(Year(dtDateFrom) & "-" & Month(dtDateFrom) & "-" & Day(dtDateFrom) & "存")) + G_objService.SB_MyVal(dtInList.Rows(i1)(Year(dtDateFrom) & "-" & Month(dtDateFrom) & "-" & Day(dtDateFrom) & "进")) - G_objService.SB_MyVal(dtInList.Rows(i1)(Year(dtDateFrom) & "-" & Month(dtDateFrom) & "-" & Day(dtDateFrom) & "出"))
            Next i1

            ' Applies the same running-stock rule as the other builders, starting from the opening
            ' column: opening 15 with day-one in 4 and out 6 leaves 13, and each later day builds
            ' on the one before.
            For i1 = 0 To dtInList.Rows.Count - 1
                For k = 0 To DateDiff("d", dtDateFrom, dtDateTo)
                    datTmp1 = DateAdd(DateInterval.Day, k - 1, dtDateFrom)
                    datTmp = DateAdd(DateInterval.Day, k, dtDateFrom)
                    dtInList.Rows(i1)(Year(datTmp) & "-" & Month(datTmp) & "-" & Day(datTmp) & "存") = _
                              G_objService.SB_MyVal(dtInList.Rows(i1)(Year(datTmp1) & "-" & Month(datTmp1) & "-" & Day(datTmp1) & "存")) + _
                              G_objService.SB_MyVal(dtInList.Rows(i1)(Year(datTmp) & "-" & Month(datTmp) & "-" & Day(datTmp) & "进")) - _
                              G_objService.SB_MyVal(dtInList.Rows(i1)(Year(datTmp) & "-" & Month(datTmp) & "-" & Day(datTmp) & "出"))
                Next k
            Next i1
            ' Removes, from the bottom up, every row whose period 进, 出 and 存 cells are all zero,
            ' blank or negative. Walking backwards keeps the remaining indices valid after each
            ' RemoveAt.
            For i1 = dtInList.Rows.Count - 1 To 0 Step -1
                bFind = True
                For k = 0 To DateDiff("d", dtDateFrom, dtDateTo)
                    datTmp1 = DateAdd(DateInterval.Day, k, dtDateFrom)
                    If G_objService.SB_MyVal(dtInList.Rows(i1)(Year(datTmp1) & "-" & Month(datTmp1) & "-" & Day(datTmp1) & "进")) > 0 Then
                        bFind = False
                    End If
                    If G_objService.SB_MyVal(dtInList.Rows(i1)(Year(datTmp1) & "-" & Month(datTmp1) & "-" & Day(datTmp1) & "出")) > 0 Then
                        bFind = False
                    End If
                    If G_objService.SB_MyVal(dtInList.Rows(i1)(Year(datTmp1) & "-" & Month(datTmp1) & "-" & Day(datTmp1) & "存")) > 0 Then
                        bFind = False
                    End If
                Next k
                If bFind = True Then

                    dtInList.Rows.RemoveAt(i1)

                End If
            Next i1
            Return dtInList
        Catch ex As Exception
            G_objService.Sys_WriteDebug("WMSDayInStockAllPallet", ex.ToString)
            Return Nothing
        End Try
    End Function

    '库存情况分析。
    Public Function WMSDayInStockTotalPalletByTable(ByVal bReCaculate As Boolean, ByVal dtDateFrom As Date, ByVal dtDateTo As Date, ByVal strAttSQLIn As String) As DataTable
        '    计算《客户凭证》
        Dim bFind As Boolean
        ' Reads daily pallet figures already stored in WMSOpStkPallet instead of deriving them
        ' from receipts and issues. Per customer, warehouse and BizDate, 进 is the summed
        ' PalletInCount and 存 is PalletStkCount + PalletInCount. bReCaculate is not read, and
        ' there is no 出 or opening column, no running total and no removal of empty rows.
        Dim i As Integer
        Dim dtInList As DataTable
        Dim drInList As DataRow
        Dim rdoInStock As ADODB.Recordset
        Dim strSQL As String
        '    先计算出期初存货、入库数量、出库数量、入出比、库存比
        Dim strFldGroup1 As String
        Dim strFldGroup2 As String
        Dim lngWHIdx As Integer, datOp As Date
        Dim i1 As Integer, i2 As Integer, datTmp As Date, datTmp1 As Date
        strSQL = "": dtInList = New DataTable: bFind = False

        '创建表头
        dtInList.Columns.Add("CustomerNo", System.Type.GetType("System.String"))
        dtInList.Columns.Add("WareHouseNo", System.Type.GetType("System.String"))
        dtInList.Columns.Add("WareHouseName", System.Type.GetType("System.String"))
        dtInList.Columns.Add("CustomerName", System.Type.GetType("System.String"))

        ' Creates only a 进 and a 存 column per day; any day without a WMSOpStkPallet row stays
        ' DBNull in the result.
        For i1 = 0 To DateDiff("d", dtDateFrom, dtDateTo)
            datTmp = DateAdd(DateInterval.Day, i1, dtDateFrom)
            dtInList.Columns.Add(Year(datTmp) & "-" & Month(datTmp) & "-" & Day(datTmp) & "进", System.Type.GetType("System.String"))
            dtInList.Columns.Add(Year(datTmp) & "-" & Month(datTmp) & "-" & Day(datTmp) & "存", System.Type.GetType("System.String"))
        Next i1

        Try
            ''各个分子
            strFldGroup1 = " Group By BizDate,WMSOpStkPallet.WareHouseNo,ObjWarehouse.ObjectNameC,WMSOpStkPallet.CustomerNo,ObjCustomer.ObjectnameC"
            ''各个种类存货增加到DATATABLE中

            strSQL = "Select SUM(PalletInCount) AS PalletInQty,SUM(PalletStkCount+PalletInCount) AS FeePalletQty,BizDate,WMSOpStkPallet.WareHouseNo,ObjWarehouse.ObjectnameC as WareHouseNameC,WMSOpStkPallet.CustomerNo,ObjCustomer.ObjectnameC as CustomernameC "
            ' Uses plain = joins to MTObject, unlike the *= joins elsewhere, so rows whose
            ' customer or warehouse has no MTObject record are left out. BizDate is filtered
            ' inclusively at both ends by comparing with the date text.
            strSQL = strSQL & "From WMSOpStkPallet,MTObject as ObjCustomer,MTObject as ObjWarehouse Where WMSOpStkPallet.CustomerNo=ObjCustomer.ObjectNo And  WMSOpStkPallet.WareHouseNo=ObjWarehouse.ObjectNo"
            strSQL = strSQL & " And WMSOpStkPallet.BizDate>='" & G_objService.GetShowDate(dtDateFrom) & "'"
            strSQL = strSQL & " And WMSOpStkPallet.BizDate<='" & G_objService.GetShowDate(dtDateTo) & "'"
            strSQL = strSQL & strAttSQLIn
            strSQL = strSQL & strFldGroup1

            rdoInStock = G_objService.DB_ExecSelectSQL(strSQL, False)

            Do While rdoInStock.EOF = False
                ' Finds the customer-and-warehouse row by linear search and appends a new one the
                ' first time a pair is seen; lngWHIdx then points at the row to post into.
                lngWHIdx = -1
                For i1 = 0 To dtInList.Rows.Count - 1
                    If dtInList.Rows(i1)("CustomerNo") = G_objService.SB_MyTrim(rdoInStock.Fields("CustomerNo").Value) And dtInList.Rows(i1)("WareHouseNo") = G_objService.SB_MyTrim(rdoInStock.Fields("WareHouseNo").Value) Then
                        lngWHIdx = i1
                        Exit For
                    End If
                Next i1
                If lngWHIdx < 0 Then
                    drInList = dtInList.NewRow

                    drInList("CustomerNo") = G_objService.SB_MyTrim(rdoInStock.Fields("CustomerNo").Value)
                    drInList("WareHouseNo") = G_objService.SB_MyTrim(rdoInStock.Fields("WareHouseNo").Value)
                    drInList("WareHouseName") = G_objService.SB_MyTrim(rdoInStock.Fields("WareHouseNameC").Value)
                    drInList("CustomerName") = G_objService.SB_MyTrim(rdoInStock.Fields("CustomernameC").Value)
                    dtInList.Rows.Add(drInList)
                    lngWHIdx = dtInList.Rows.Count - 1

                End If
                ' The grouping includes BizDate, so each result row fills exactly one day's pair
                ' of cells, and the values are assigned, not added.
                datOp = G_objService.DB_MyDate(rdoInStock.Fields("BizDate").Value)
                dtInList.Rows(lngWHIdx)(Year(datOp) & "-" & Month(datOp) & "-" & Day(datOp) & "进") = G_objService.SB_MyVal(rdoInStock.Fields("PalletInQty").Value)
                dtInList.Rows(lngWHIdx)(Year(datOp) & "-" & Month(datOp) & "-" & Day(datOp) & "存") = G_objService.SB_MyVal(rdoInStock.Fields("FeePalletQty").Value)

                rdoInStock.MoveNext()
            Loop

            Return dtInList
        Catch ex As Exception
            G_objService.Sys_WriteDebug("WMSDayInStockAllPallet", ex.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Binary search over the whole table for a row whose field, as text, equals the integer key as
    ''' text, returning that index or -1. The table must be sorted in the same text order the &gt;
    ''' comparison uses, so numeric IDs have to be sorted as text ('10' before '9'). When several
    ''' rows match, any one of their indexes may come back.
    ''' </summary>
    Private Function SubBinSearch(ByVal oData As DataTable, ByVal strFieldName As String, ByVal lKey As Integer) As Integer
        '    二分法查找
        Dim lMin As Integer, lMax As Integer, lCur As Integer

        SubBinSearch = -1

        lMin = 0 : lMax = oData.Rows.Count - 1
        Do While lMin <= lMax
            ' The / operator does floating division, and assigning to Integer rounds to even: (0 +
            ' 3) / 2 = 1.5 gives 2, and (0 + 1) / 2 gives 0. The result always stays between lMin
            ' and lMax, so each step shrinks the range and the loop ends.
            lCur = (lMin + lMax) / 2
            If CStr(oData.Rows(lCur).Item(strFieldName)) = CStr(lKey) Then
                SubBinSearch = lCur : Exit Function
            End If
            If CStr(oData.Rows(lCur).Item(strFieldName)) > CStr(lKey) Then
                lMax = lCur - 1
            Else
                lMin = lCur + 1
            End If
        Loop

    End Function

    ''' <summary>
    ''' Runs the same search over the inclusive range lIdxFrom to lIdxTo with a string key. Equality
    ''' uses =, while the direction comes from StrComp in text mode, which ignores case. Callers
    ''' upper-case CodeAll keys, so both comparisons agree. The result is -1 when the range is empty
    ''' or the key is absent.
    ''' </summary>
    Private Function SubBinSearch(ByVal oData As DataTable, ByVal strFieldName As String, ByVal strKey As String, ByVal lIdxFrom As Integer, ByVal lIdxTo As Integer) As Integer
        '    二分法查找
        Dim lMin As Integer, lMax As Integer, lCur As Integer

        SubBinSearch = -1

        lMin = lIdxFrom : lMax = lIdxTo
        Do While lMin <= lMax
            lCur = (lMin + lMax) / 2
            If oData.Rows(lCur).Item(strFieldName) = strKey Then
                SubBinSearch = lCur : Exit Function
            End If
            If StrComp(oData.Rows(lCur).Item(strFieldName), strKey, CompareMethod.Text) > 0 Then
                lMax = lCur - 1
            Else
                lMin = lCur + 1
            End If
        Loop
    End Function

    ''' <summary>
    ''' Finds the first index in lIdxFrom to lIdxTo holding strKey in a sorted table, or -1. Cells
    ''' smaller than the key push lMin past them, and other cells pull lMax below them, so lMin ends
    ''' at the first cell not smaller than the key. With values A, B, B, C and key B, the loop ends
    ''' with lMin = 1, which holds B.
    ''' </summary>
    Private Function SubBinGetFirst(ByVal oData As DataTable, ByVal strFieldName As String, ByVal strKey As String, ByVal lIdxFrom As Integer, ByVal lIdxTo As Integer) As Integer
        '    二分法查找
        Dim lMin As Integer, lMax As Integer, lCur As Integer
        lMin = lIdxFrom : lMax = lIdxTo
        lCur = (lMin + lMax) / 2
        Do While lMin <= lMax
            If oData.Rows(lCur).Item(strFieldName) < strKey Then
                lMin = lCur + 1
            Else
                lMax = lCur - 1
            End If
            lCur = (lMin + lMax) / 2
        Loop
        ' lMin counts as a hit only if it still lies inside the range and its cell equals the key.
        ' Otherwise every cell was smaller, or the first cell not smaller differs from the key.
        If lMin <= lIdxTo And oData.Rows(lMin).Item(strFieldName) = strKey Then
            SubBinGetFirst = lMin
            Exit Function
        End If
        SubBinGetFirst = -1
    End Function

    ''' <summary>
    ''' Mirrors SubBinGetFirst for the last match. Cells not greater than the key push lMin up, so
    ''' lMax ends on the last cell not greater than the key. With values A, B, B, C and key B, the
    ''' loop ends with lMax = 2, which is returned.
    ''' </summary>
    Private Function SubBinGetLast(ByVal oData As DataTable, ByVal strFieldName As String, ByVal strKey As String, ByVal lIdxFrom As Integer, ByVal lIdxTo As Integer) As Integer
        '    二分法查找
        Dim lMin As Integer, lMax As Integer, lCur As Integer, lLast As Integer
        lMin = lIdxFrom : lMax = lIdxTo
        lCur = (lMin + lMax) / 2
        Do While lMin <= lMax
            If oData.Rows(lCur).Item(strFieldName) > strKey Then
                lMax = lCur - 1
            Else
                lMin = lCur + 1
            End If
            lCur = (lMin + lMax) / 2
        Loop
        ' lMax counts as a hit only if it has not dropped below lIdxFrom and its cell equals the
        ' key; otherwise the function returns -1.
        If lMax >= lIdxFrom And oData.Rows(lMax).Item(strFieldName) = strKey Then
            SubBinGetLast = lMax
            Exit Function
        End If
        SubBinGetLast = -1
    End Function
End Module
