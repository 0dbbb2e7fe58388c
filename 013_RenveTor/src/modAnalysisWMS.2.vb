' Builds daily warehouse stock reports as DataTables, with three text columns per calendar day
' holding the quantity received, the quantity shipped and the running balance. Two builders read
' the database through G_objService. WMSDayInStockTotalQty groups stock by warehouse, customer and
' material, and WMSDateInStockItemQty keeps one row per receipt line. Six wrappers call one of the
' two builders and rewrite every day cell in place as weight, volume or pallet count. When
' bReCaculate is true, a builder first rewrites InItemOutDateQty on every receipt line before it
' reads opening stock. A builder that fails logs the exception and returns Nothing, and each
' wrapper passes that Nothing back to its caller.
Option Strict Off
Option Explicit On
Imports ADODB
Module modAnalysisWMS

    '***************************************WMS*********************************************************************
    Function WMSDayInStockTotalWT(ByVal bReCaculate As Boolean, ByVal dtDateFrom As Date, ByVal dtDateTo As Date, ByVal strAttSQLIn As String, ByVal strAttSQLOut As String) As DataTable
        Dim dtData As DataTable
        Dim i, j As Integer
        Dim dtDate As Date
        Dim dtDateFromBal As Date

        ' Day cells arrive as piece quantities. Each one is multiplied by the row's InItemWeight
        ' and divided by 1000, for example 250 pieces × 4 / 1000 = 1.
        dtData = WMSDayInStockTotalQty(bReCaculate, dtDateFrom, dtDateTo, strAttSQLIn, strAttSQLOut)
        If dtData Is Nothing Then Return Nothing

        ' The inner loop runs DateDiff + 1 times, so it covers dtDateFrom through dtDateTo
        ' inclusive. The seed balance column for the day before dtDateFrom is never converted and
        ' stays in pieces.
        For i = 0 To dtData.Rows.Count - 1
            For j = 0 To DateDiff("d", dtDateFrom, dtDateTo)
                dtDateFromBal = DateAdd(DateInterval.Day, (j - 1), dtDateFrom)
                dtDate = DateAdd(DateInterval.Day, j, dtDateFrom)

                ' The product is not rounded, unlike the volume version. It is written back into
                ' the same text column, so after this loop the table no longer holds quantities.
                dtData.Rows(i)(Year(dtDate) & "-" & Month(dtDate) & "-" & Day(dtDate) & "进") = G_objService.SB_MyVal(dtData.Rows(i)(Year(dtDate) & "-" & Month(dtDate) & "-" & Day(dtDate) & "进")) * G_objService.SB_MyVal(dtData.Rows(i)("InItemWeight")) / 1000
                dtData.Rows(i)(Year(dtDate) & "-" & Month(dtDate) & "-" & Day(dtDate) & "出") = G_objService.SB_MyVal(dtData.Rows(i)(Year(dtDate) & "-" & Month(dtDate) & "-" & Day(dtDate) & "出")) * G_objService.SB_MyVal(dtData.Rows(i)("InItemWeight")) / 1000
                dtData.Rows(i)(Year(dtDate) & "-" & Month(dtDate) & "-" & Day(dtDate) & "存") = G_objService.SB_MyVal(dtData.Rows(i)(Year(dtDate) & "-" & Month(dtDate) & "-" & Day(dtDate) & "存")) * G_objService.SB_MyVal(dtData.Rows(i)("InItemWeight")) / 1000
            Next j
        Next

        WMSDayInStockTotalWT = dtData
    End Function
    ''' <summary>
    ''' Same shape as the weight conversion, but each cell is multiplied by InItemVolumn with no
    ''' division and then rounded to three decimals. For example, 7 × 0.1234 = 0.8638 becomes 0.864.
    ''' </summary>
    Function WMSDayInStockTotalVOL(ByVal bReCaculate As Boolean, ByVal dtDateFrom As Date, ByVal dtDateTo As Date, ByVal strAttSQLIn As String, ByVal strAttSQLOut As String) As DataTable
        Dim dtData As DataTable
        Dim i, j As Integer
        Dim dtDate As Date
        Dim dtDateFromBal As Date

        dtData = WMSDayInStockTotalQty(bReCaculate, dtDateFrom, dtDateTo, strAttSQLIn, strAttSQLOut)
        If dtData Is Nothing Then Return Nothing

        For i = 0 To dtData.Rows.Count - 1
            For j = 0 To DateDiff("d", dtDateFrom, dtDateTo)
                dtDateFromBal = DateAdd(DateInterval.Day, (j - 1), dtDateFrom)
                dtDate = DateAdd(DateInterval.Day, j, dtDateFrom)

                ' Math.Round by default rounds an exact midpoint to the even digit, so a fourth
                ' decimal of exactly 5 does not always round up.
                dtData.Rows(i)(Year(dtDate) & "-" & Month(dtDate) & "-" & Day(dtDate) & "进") = Math.Round(G_objService.SB_MyVal(dtData.Rows(i)(Year(dtDate) & "-" & Month(dtDate) & "-" & Day(dtDate) & "进")) * G_objService.SB_MyVal(dtData.Rows(i)("InItemVolumn")), 3)
                dtData.Rows(i)(Year(dtDate) & "-" & Month(dtDate) & "-" & Day(dtDate) & "出") = Math.Round(G_objService.SB_MyVal(dtData.Rows(i)(Year(dtDate) & "-" & Month(dtDate) & "-" & Day(dtDate) & "出")) * G_objService.SB_MyVal(dtData.Rows(i)("InItemVolumn")), 3)
                dtData.Rows(i)(Year(dtDate) & "-" & Month(dtDate) & "-" & Day(dtDate) & "存") = Math.Round(G_objService.SB_MyVal(dtData.Rows(i)(Year(dtDate) & "-" & Month(dtDate) & "-" & Day(dtDate) & "存")) * G_objService.SB_MyVal(dtData.Rows(i)("InItemVolumn")), 3)
            Next j
        Next

        WMSDayInStockTotalVOL = dtData
    End Function
    ''' <summary>
    ''' Turns each day's received, shipped and balance quantities into pallet counts, rounding any
    ''' partial pallet up to a whole one.
    ''' </summary>
    Function WMSDayInStockTotalPallet(ByVal bReCaculate As Boolean, ByVal dtDateFrom As Date, ByVal dtDateTo As Date, ByVal strAttSQLIn As String, ByVal strAttSQLOut As String) As DataTable
        Dim dtData As DataTable
        Dim i, j As Integer
        Dim dtDate As Date
        Dim dtDateFromBal As Date
        Dim dPallet, dTotal As Decimal

        dtData = WMSDayInStockTotalQty(bReCaculate, dtDateFrom, dtDateTo, strAttSQLIn, strAttSQLOut)
        If dtData Is Nothing Then Return Nothing

        For i = 0 To dtData.Rows.Count - 1
            For j = 0 To DateDiff("d", dtDateFrom, dtDateTo)
                dtDateFromBal = DateAdd(DateInterval.Day, (j - 1), dtDateFrom)
                dtDate = DateAdd(DateInterval.Day, j, dtDateFrom)
                ' InItemPCSPerPallet is a per-row value. It is read again on every day but is the
                ' same for the whole row.
                dPallet = G_objService.SB_MyVal(dtData.Rows(i)("InItemPCSPerPallet"))

                ' When the per-pallet count is not greater than zero, every cell of that row stays
                ' in pieces, so one table can mix units from row to row.
                If dPallet > 0 Then
                    dTotal = G_objService.SB_MyVal(dtData.Rows(i)(Year(dtDate) & "-" & Month(dtDate) & "-" & Day(dtDate) & "进"))
                    ' Ceiling division: 20 pieces at 10 per pallet gives 20 Mod 10 = 0, so the
                    ' cell becomes 2. With 25 pieces, 25 Mod 10 = 5, so the cell becomes Int(2.5)
                    ' + 1 = 3. A negative balance of −5 gives Int(−0.5) + 1 = 0.
                    If dTotal Mod dPallet = 0 Then
                        dtData.Rows(i)(Year(dtDate) & "-" & Month(dtDate) & "-" & Day(dtDate) & "进") = Int(dTotal / dPallet)
                    Else
                        dtData.Rows(i)(Year(dtDate) & "-" & Month(dtDate) & "-" & Day(dtDate) & "进") = Int(dTotal / dPallet) + 1
                    End If
                    dTotal = G_objService.SB_MyVal(dtData.Rows(i)(Year(dtDate) & "-" & Month(dtDate) & "-" & Day(dtDate) & "出"))
                    If dTotal Mod dPallet = 0 Then
                        dtData.Rows(i)(Year(dtDate) & "-" & Month(dtDate) & "-" & Day(dtDate) & "出") = Int(dTotal / dPallet)
                    Else
                        dtData.Rows(i)(Year(dtDate) & "-" & Month(dtDate) & "-" & Day(dtDate) & "出") = Int(dTotal / dPallet) + 1
                    End If
                    dTotal = G_objService.SB_MyVal(dtData.Rows(i)(Year(dtDate) & "-" & Month(dtDate) & "-" & Day(dtDate) & "存"))
                    If dTotal Mod dPallet = 0 Then
                        dtData.Rows(i)(Year(dtDate) & "-" & Month(dtDate) & "-" & Day(dtDate) & "存") = Int(dTotal / dPallet)
                    Else
                        dtData.Rows(i)(Year(dtDate) & "-" & Month(dtDate) & "-" & Day(dtDate) & "存") = Int(dTotal / dPallet) + 1
                    End If
                End If
            Next j
        Next

        WMSDayInStockTotalPallet = dtData
    End Function
    ''' <summary>
    ''' Builds the grouped report with one row per warehouse, customer and material key. It seeds
    ''' each row with stock left before dtDateFrom, fills daily receipts and shipments, and rolls
    ''' the balance forward day by day. It then drops rows with no positive value and adds per-unit
    ''' weight, volume and pieces per pallet from the material's package record.
    ''' </summary>
    Function WMSDayInStockTotalQty(ByVal bReCaculate As Boolean, ByVal dtDateFrom As Date, ByVal dtDateTo As Date, ByVal strAttSQLIn As String, ByVal strAttSQLOut As String) As DataTable
        Dim dtData As DataTable
        Dim strSQL As String = ""
        Dim dtRow As DataRow
        Dim rsData As ADODB.Recordset
        Dim bInFind As Boolean = False
        Dim dtDateFromBal As Date
        Dim i, j As Integer
        Dim dtDate As Date

        dtData = New DataTable
        bInFind = False
        ' The key and name columns come first. The three per-unit columns stay empty until the
        ' package lookup at the end of the Try block.
        dtData.Columns.Add("CustomerNo", Type.GetType("System.String"))
        dtData.Columns.Add("WareHouseNo", Type.GetType("System.String"))
        dtData.Columns.Add("InItemCargoNo", Type.GetType("System.String"))
        dtData.Columns.Add("WareHouseName", Type.GetType("System.String"))
        dtData.Columns.Add("CustomerName", Type.GetType("System.String"))
        dtData.Columns.Add("MaterialName", Type.GetType("System.String"))
        dtData.Columns.Add("InItemWeight", Type.GetType("System.String"))
        dtData.Columns.Add("InItemVolumn", Type.GetType("System.String"))
        dtData.Columns.Add("InItemPCSPerPallet", Type.GetType("System.String"))

        ' This seed column is named for the day before dtDateFrom with the balance suffix. The
        ' rolling loop reads it as the "previous day" of the first day in the range.
        dtDateFromBal = DateAdd("d", -1, dtDateFrom)
        dtData.Columns.Add(Year(dtDateFromBal) & "-" & Month(dtDateFromBal) & "-" & Day(dtDateFromBal) & "存", Type.GetType("System.String"))

        Try
            ' The update must run before the opening-stock query, because that query subtracts
            ' InItemOutDateQty. The update sets InItemOutDateQty on every receipt line to the
            ' total shipped against it before dtDateFrom, or 0 when nothing was shipped. With
            ' bReCaculate false, whatever value is already stored is used.
            If bReCaculate Then
                '设定原有数据
                strSQL = "Update WMSInItem Set InItemOutDateQty=ISNULL((Select SUM(OutItemQty) From WMSOutItem,WMSOutMain Where WMSOutItem.OutMainID=WMSOutMain.OutMainID And WMSOutItem.InItemID =WMSInItem.InItemID And WMSOutMain.OutMainDate<'" & G_objService.GetShowDate(dtDateFrom) & "'),0)"
                G_objService.DB_ExecUpdateSQL(strSQL, False)
            End If

            i = 1
            ' Each day gets its in, out and balance columns in that order. Names are
            ' year-month-day with no zero padding plus a suffix. Every later lookup rebuilds the
            ' name the same way, and the SQL Year/Month/Day integers trimmed to text produce the
            ' same unpadded form.
            For i = 0 To DateDiff("d", dtDateFrom, dtDateTo)
                dtDate = DateAdd(DateInterval.Day, i, dtDateFrom)
                dtData.Columns.Add(Year(dtDate) & "-" & Month(dtDate) & "-" & Day(dtDate) & "进", Type.GetType("System.String"))
                dtData.Columns.Add(Year(dtDate) & "-" & Month(dtDate) & "-" & Day(dtDate) & "出", Type.GetType("System.String"))
                dtData.Columns.Add(Year(dtDate) & "-" & Month(dtDate) & "-" & Day(dtDate) & "存", Type.GetType("System.String"))
            Next i

            Dim strGroup, strGroupOut As String

            '取日期前的累计库存盘账数据
            strGroup = " Group By WMSInMain.WareHouseNo,WMSInMStkN.ObjectNameC,WMSInMain.InCustomerNo,InCustomerNo.ObjectnameC,InItemCargoNo,WMSItCNo.MaterialNameC"
            strGroupOut = " Group By WMSOutMain.WareHouseNo,WMSOutMStkN.ObjectNameC,WMSOutMain.OutCustomerNo,OutCustomerNo.ObjectnameC,OutItemCargoNo,WMSItCNo.MaterialNameC"

            strSQL = "Select WMSInMain.WareHouseNo,WMSInMStkN.objectnamec as WareHouseNamec,WMSInMain.InCustomerNo,InCustomerNo.ObjectnameC as CustomernameC,InItemCargoNo,WMSItCNo.MaterialNameC,Sum(InItemQty-InItemOutDateQty) As KCInventoryQty"
            strSQL = strSQL & " From WMSInMain,WMSInItem,MTObject As WMSInMStkN,MTObject As InCustomerNo, MTMaterial As WMSItCNo "
            ' The *= operator is the old SQL Server left-outer-join form. A receipt whose
            ' warehouse or customer has no MTObject entry still appears with an empty name. The
            ' material join is an inner join, so a cargo number missing from MTMaterial drops the
            ' line.
            strSQL = strSQL & " Where WMSInMain.InMainID=WMSInItem.InMainID and WMSInMain.ConFirmFlag=1 And WMSInMain.WareHouseNo *= WMSInMStkN.ObjectNo And WMSInMain.InCustomerNo *= InCustomerNo.ObjectNo And WMSInItem.InItemCargoNo = WMSItCNo.MaterialNo "
            ' strAttSQLIn is pasted into the WHERE clause as raw text. It must be empty or begin
            ' with a connective such as " And ". It may use the aliases declared in this FROM
            ' clause.
            strSQL = strSQL & strAttSQLIn
            ' Opening stock is the sum of InItemQty − InItemOutDateQty over confirmed receipts
            ' dated before the start day.
            strSQL = strSQL & " And WMSInMain.InMainDate<'" & G_objService.GetShowDate(dtDateFrom) & "'"
            ' Receipt lines with nothing left are excluded. A key whose stock was fully shipped
            ' before the start therefore gets no seed row here.
            strSQL = strSQL & " And (InItemQty-InItemOutDateQty)>0"

            strSQL = strSQL & strGroup
            strSQL = strSQL & " Order By WMSInMain.WareHouseNo,WMSInMain.InCustomerNo,InItemCargoNo"

            rsData = G_objService.DB_ExecSelectSQL(strSQL, False)

            ' Each grouped record becomes a new row, with its remaining quantity stored in the
            ' seed balance column.
            While rsData.EOF = False
                dtRow = dtData.NewRow
                dtRow("CustomerNo") = G_objService.SB_MyTrim(rsData.Fields("InCustomerNo").Value)
                dtRow("WareHouseNo") = G_objService.SB_MyTrim(rsData.Fields("WareHouseNo").Value)
                dtRow("InItemCargoNo") = G_objService.SB_MyTrim(rsData.Fields("InItemCargoNo").Value)
                dtRow("WareHouseName") = G_objService.SB_MyTrim(rsData.Fields("WareHouseNameC").Value)
                dtRow("CustomerName") = G_objService.SB_MyTrim(rsData.Fields("CustomernameC").Value)
                dtRow("MaterialName") = G_objService.SB_MyTrim(rsData.Fields("MaterialNameC").Value)
                dtRow(Year(dtDateFromBal) & "-" & Month(dtDateFromBal) & "-" & Day(dtDateFromBal) & "存") = G_objService.SB_MyVal(rsData.Fields("KCInventoryQty").Value)
                dtData.Rows.Add(dtRow)
                rsData.MoveNext()
            End While

            '取入库数量
            strSQL = " Select Year(InMainDate) as GYear,Month(InMainDate)as GMonth,Day(InMainDate)as GDay,WMSInMain.WareHouseNo,WMSInMStkN.ObjectnameC as WareHouseNameC,WMSInMain.InCustomerNo,InCustomerNo.ObjectnameC as CustomernameC,InItemCargoNo,WMSItCNo.MaterialNameC,Sum(InItemQty) As InInventoryQty,Sum(InPackageQty) As InInventoryPkgQty"
            strSQL = strSQL & " from WMSInMain,WMSInItem,MTObject As WMSInMStkN,MTObject As InCustomerNo, MTMaterial As WMSItCNo "
            strSQL = strSQL & " Where WMSInMain.InMainID=WMSInItem.InMainID and WMSInMain.ConFirmFlag=1 And WMSInMain.WareHouseNo *= WMSInMStkN.ObjectNo And WMSInMain.InCustomerNo *= InCustomerNo.ObjectNo And WMSInItem.InItemCargoNo = WMSItCNo.MaterialNo "
            strSQL = strSQL & strAttSQLIn
            ' The upper bound is "before the day after dtDateTo" rather than "on or before
            ' dtDateTo", so records on the last day that carry a time of day are still included.
            strSQL = strSQL & " And WMSInMain.InMainDate>='" & G_objService.GetShowDate(dtDateFrom) & "' and WMSInMain.InMainDate<'" & G_objService.GetShowDate(DateAdd(DateInterval.Day, 1, dtDateTo)) & "'"

            strSQL = strSQL & strGroup & ",Year(InMainDate),Month(InMainDate),Day(InMainDate)"
            strSQL = strSQL & " Order By WMSInMain.WareHouseNo,WMSInMain.InCustomerNo,InItemCargoNo,GYear,GMonth,GDay"

            rsData = G_objService.DB_ExecSelectSQL(strSQL, False)
            While rsData.EOF = False
                bInFind = False
                ' A linear scan finds the row with the same customer, warehouse and material, and
                ' the first match wins. The Object-to-String comparisons are resolved at run time
                ' under Option Strict Off.
                For i = 0 To dtData.Rows.Count - 1
                    If (dtData.Rows(i)("CustomerNo") = G_objService.SB_MyTrim(rsData.Fields("InCustomerNo").Value)) And (dtData.Rows(i)("WareHouseNo") = G_objService.SB_MyTrim(rsData.Fields("WareHouseNo").Value)) _
                             And (dtData.Rows(i)("InItemCargoNo") = G_objService.SB_MyTrim(rsData.Fields("InItemCargoNo").Value)) Then
                        ' The cell is assigned rather than added to. The query grouping guarantees
                        ' at most one record per key per day.
                        dtData.Rows(i)(G_objService.SB_MyTrim(rsData.Fields("GYear").Value) & "-" & G_objService.SB_MyTrim(rsData.Fields("GMonth").Value) & "-" & G_objService.SB_MyTrim(rsData.Fields("GDay").Value) & "进") = G_objService.SB_MyTrim(rsData.Fields("InInventoryQty").Value)
                        bInFind = True
                        Exit For
                    End If
                Next
                ' A key with receipts in the range but no opening stock gets a new row. Its seed
                ' balance is left empty.
                If bInFind = False Then
                    dtRow = dtData.NewRow
                    dtRow("CustomerNo") = G_objService.SB_MyTrim(rsData.Fields("InCustomerNo").Value)
                    dtRow("WareHouseNo") = G_objService.SB_MyTrim(rsData.Fields("WareHouseNo").Value)
                    dtRow("InItemCargoNo") = G_objService.SB_MyTrim(rsData.Fields("InItemCargoNo").Value)
                    dtRow("WareHouseName") = G_objService.SB_MyTrim(rsData.Fields("WareHouseNameC").Value)
                    dtRow("CustomerName") = G_objService.SB_MyTrim(rsData.Fields("CustomernameC").Value)
                    dtRow("MaterialName") = G_objService.SB_MyTrim(rsData.Fields("MaterialNameC").Value)
                    dtRow(G_objService.SB_MyTrim(rsData.Fields("GYear").Value) & "-" & G_objService.SB_MyTrim(rsData.Fields("GMonth").Value) & "-" & G_objService.SB_MyTrim(rsData.Fields("GDay").Value) & "进") = G_objService.SB_MyVal(rsData.Fields("InInventoryQty").Value)
                    dtData.Rows.Add(dtRow)
                End If
                rsData.MoveNext()
            End While

            '取出库数量 
            strSQL = "Select Year(OutMainDate) as Gyear,Month(OutMainDate)as GMonth,Day(OutMainDate)as GDay,WMSOutMain.WareHouseNo,WMSOutMStkN.ObjectnameC as WareHouseNameC,WMSOutMain.OutCustomerNo,OutCustomerNo.ObjectnameC as CustomernameC,OutItemCargoNo,WMSItCNo.MaterialNameC,Sum(OutItemQty) As OutInventoryQty,Sum(OutPackageQty) As OutInventoryPkgQty"
            strSQL = strSQL & " from WMSOutMain,WMSOutItem,MTObject As WMSOutMStkN,MTObject As OutCustomerNo, MTMaterial As WMSItCNo "
            strSQL = strSQL & " Where WMSOutMain.OutMainID=WMSOutItem.OutMainID  And WMSOutMain.WareHouseNo *= WMSOutMStkN.ObjectNo And WMSOutMain.OutCustomerNo *= OutCustomerNo.ObjectNo And WMSOutItem.OutItemCargoNo = WMSItCNo.MaterialNo  "
            strSQL = strSQL & strAttSQLOut
            strSQL = strSQL & " And WMSOutMain.OutMainDate>='" & G_objService.GetShowDate(dtDateFrom) & "' and WMSOutMain.OutMainDate<'" & G_objService.GetShowDate(DateAdd(DateInterval.Day, 1, dtDateTo)) & "'"

            strSQL = strSQL & strGroupOut & ",Year(OutMainDate),Month(OutMainDate),Day(OutMainDate)"
            strSQL = strSQL & " Order By WMSOutMain.WareHouseNo,WMSOutMain.OutCustomerNo,OutItemCargoNo,GYear,GMonth,GDay"

            rsData = G_objService.DB_ExecSelectSQL(strSQL, False)
            While rsData.EOF = False
                bInFind = False
                For i = 0 To dtData.Rows.Count - 1
                    ' Shipment keys are compared with the row keys, so a shipped cargo number must
                    ' equal the InItemCargoNo stored in the row.
                    If (dtData.Rows(i)("CustomerNo") = G_objService.SB_MyTrim(rsData.Fields("OutCustomerNo").Value)) And (dtData.Rows(i)("WareHouseNo") = G_objService.SB_MyTrim(rsData.Fields("WareHouseNo").Value)) _
                             And (dtData.Rows(i)("InItemCargoNo") = G_objService.SB_MyTrim(rsData.Fields("OutItemCargoNo").Value)) Then
                        dtData.Rows(i)(G_objService.SB_MyTrim(rsData.Fields("GYear").Value) & "-" & G_objService.SB_MyTrim(rsData.Fields("GMonth").Value) & "-" & G_objService.SB_MyTrim(rsData.Fields("GDay").Value) & "出") = G_objService.SB_MyTrim(rsData.Fields("OutInventoryQty").Value)
                        bInFind = True
                        Exit For
                    End If
                Next
                ' A shipment whose key has neither opening stock nor receipts in the range has no
                ' row. Its quantity is only written to the debug log and never reaches the table.
                If bInFind = False Then
                    G_objService.Sys_WriteDebug("WMSAnalysis_WMSDayInStock", "Not in List 出库数量" & G_objService.SB_MyVal(rsData.Fields("OutInventoryQty").Value))
                End If
                rsData.MoveNext()
            End While

            '取 计算第一天的库存量 00 01 02 03 
            For i = 0 To dtData.Rows.Count - 1
                dtData.Rows(i)(Year(dtDateFrom) & "-" & Month(dtDateFrom) & "-" & Day(dtDateFrom) & "存") = G_objService.SB_MyVal(dtData.Rows(i)(Year(dtDateFrom) & "-" & Month(dtDateFrom) & "-" & Day(dtDateFrom) & "存")) + G_objService.SB_MyVal(dtData.Rows(i)(Year(dtDateFrom) & "-" & Month(dtDateFrom) & "-" & Day(dtDateFrom) & "进")) - G_objService.SB_MyVal(dtData.Rows(i)(Year(dtDateFrom) & "-" & Month(dtDateFrom) & "-" & Day(dtDateFrom) & "出"))
            Next

            '第一天加
            For i = 0 To dtData.Rows.Count - 1
                ' Running balance: each day's balance is the previous day's balance plus that
                ' day's in minus that day's out, and j = 0 reads the seed column. For example,
                ' seed 100 with in 20 and out 30 gives 90. A next day with out 10 gives 80.
                For j = 0 To DateDiff("d", dtDateFrom, dtDateTo)
                    dtDateFromBal = DateAdd(DateInterval.Day, (j - 1), dtDateFrom)
                    dtDate = DateAdd(DateInterval.Day, j, dtDateFrom)
                    dtData.Rows(i)(Year(dtDate) & "-" & Month(dtDate) & "-" & Day(dtDate) & "存") = G_objService.SB_MyVal(dtData.Rows(i)(Year(dtDateFromBal) & "-" & Month(dtDateFromBal) & "-" & Day(dtDateFromBal) & "存")) + G_objService.SB_MyVal(dtData.Rows(i)(Year(dtDate) & "-" & Month(dtDate) & "-" & Day(dtDate) & "进")) - G_objService.SB_MyVal(dtData.Rows(i)(Year(dtDate) & "-" & Month(dtDate) & "-" & Day(dtDate) & "出"))
                Next
            Next


            ' The loop walks backwards so that RemoveAt does not shift rows that have not been
            ' checked yet. A row is removed when no day in the range has a positive in, out or
            ' balance, which also drops rows whose balance stays at zero or below with no
            ' movement.
            For i = dtData.Rows.Count - 1 To 0 Step -1
                bInFind = True
                For j = 0 To DateDiff("d", dtDateFrom, dtDateTo)
                    dtDate = DateAdd(DateInterval.Day, j, dtDateFrom)
                    If G_objService.SB_MyVal(dtData.Rows(i)(Year(dtDate) & "-" & Month(dtDate) & "-" & Day(dtDate) & "进")) > 0 Then
                        bInFind = False
                    End If
                    If G_objService.SB_MyVal(dtData.Rows(i)(Year(dtDate) & "-" & Month(dtDate) & "-" & Day(dtDate) & "出")) > 0 Then
                        bInFind = False
                    End If
                    If G_objService.SB_MyVal(dtData.Rows(i)(Year(dtDate) & "-" & Month(dtDate) & "-" & Day(dtDate) & "存")) > 0 Then
                        bInFind = False
                    End If
                Next j
                If bInFind Then
                    dtData.Rows.RemoveAt(i)
                End If
            Next

            '取重量等
            For i = 0 To dtData.Rows.Count - 1
                ' One lookup runs per remaining row, joining the material to its package record.
                ' Single quotes in the cargo number are doubled so the literal stays intact.
                strSQL = "Select VOLCount,WTCount,PCSPerPallet From MTMaterial,WMSMTPackage Where MTMaterial.WMSPackageID=WMSMTPackage.WMSPackageID And MTMaterial.MaterialNo='" & Replace(dtData.Rows(i)("InItemCargoNo").ToString, "'", "''") & "'"
                rsData = G_objService.DB_ExecSelectSQL(strSQL, False)
                ' Only the first returned record is used. When the material has no package record,
                ' the three per-unit columns stay unset.
                If rsData.EOF = False Then
                    dtData.Rows(i)("InItemWeight") = G_objService.SB_MyTrim(rsData.Fields("WTCount").Value)
                    dtData.Rows(i)("InItemVolumn") = G_objService.SB_MyTrim(rsData.Fields("VOLCount").Value)
                    dtData.Rows(i)("InItemPCSPerPallet") = G_objService.SB_MyTrim(rsData.Fields("PCSPerPallet").Value)
                End If
            Next
            WMSDayInStockTotalQty = dtData
        Catch ex As Exception
            G_objService.Sys_WriteDebug("WMSAnalysis_WMSDayInStock", ex.ToString)
            WMSDayInStockTotalQty = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Applies the same weight conversion to the per-receipt-line report. Each row uses the
    ''' InItemWeight stored on its own receipt line instead of a material-level value.
    ''' </summary>
    Function WMSDateInStockItemWT(ByVal bReCaculate As Boolean, ByVal dtDateFrom As Date, ByVal dtDateTo As Date, ByVal strAttSQLIn As String, ByVal strAttSQLOut As String) As DataTable
        Dim dtData As DataTable
        Dim i, j As Integer
        Dim dtDate As Date
        Dim dtDateFromBal As Date

        dtData = WMSDateInStockItemQty(bReCaculate, dtDateFrom, dtDateTo, strAttSQLIn, strAttSQLOut)
        If dtData Is Nothing Then Return Nothing

        For i = 0 To dtData.Rows.Count - 1
            For j = 0 To DateDiff("d", dtDateFrom, dtDateTo)
                dtDateFromBal = DateAdd(DateInterval.Day, (j - 1), dtDateFrom)
                dtDate = DateAdd(DateInterval.Day, j, dtDateFrom)

                dtData.Rows(i)(Year(dtDate) & "-" & Month(dtDate) & "-" & Day(dtDate) & "进") = G_objService.SB_MyVal(dtData.Rows(i)(Year(dtDate) & "-" & Month(dtDate) & "-" & Day(dtDate) & "进")) * G_objService.SB_MyVal(dtData.Rows(i)("InItemWeight")) / 1000
                dtData.Rows(i)(Year(dtDate) & "-" & Month(dtDate) & "-" & Day(dtDate) & "出") = G_objService.SB_MyVal(dtData.Rows(i)(Year(dtDate) & "-" & Month(dtDate) & "-" & Day(dtDate) & "出")) * G_objService.SB_MyVal(dtData.Rows(i)("InItemWeight")) / 1000
                dtData.Rows(i)(Year(dtDate) & "-" & Month(dtDate) & "-" & Day(dtDate) & "存") = G_objService.SB_MyVal(dtData.Rows(i)(Year(dtDate) & "-" & Month(dtDate) & "-" & Day(dtDate) & "存")) * G_objService.SB_MyVal(dtData.Rows(i)("InItemWeight")) / 1000
            Next j
        Next

        WMSDateInStockItemWT = dtData
    End Function
    ''' <summary>
    ''' Volume conversion for the per-receipt-line report, using the line's own InItemVolumn. The
    ''' result is rounded to three decimals as in the grouped version.
    ''' </summary>
    Function WMSDateInStockItemVOL(ByVal bReCaculate As Boolean, ByVal dtDateFrom As Date, ByVal dtDateTo As Date, ByVal strAttSQLIn As String, ByVal strAttSQLOut As String) As DataTable
        Dim dtData As DataTable
        Dim i, j As Integer
        Dim dtDate As Date
        Dim dtDateFromBal As Date

        dtData = WMSDateInStockItemQty(bReCaculate, dtDateFrom, dtDateTo, strAttSQLIn, strAttSQLOut)
        If dtData Is Nothing Then Return Nothing

        For i = 0 To dtData.Rows.Count - 1
            For j = 0 To DateDiff("d", dtDateFrom, dtDateTo)
                dtDateFromBal = DateAdd(DateInterval.Day, (j - 1), dtDateFrom)
                dtDate = DateAdd(DateInterval.Day, j, dtDateFrom)

                dtData.Rows(i)(Year(dtDate) & "-" & Month(dtDate) & "-" & Day(dtDate) & "进") = Math.Round(G_objService.SB_MyVal(dtData.Rows(i)(Year(dtDate) & "-" & Month(dtDate) & "-" & Day(dtDate) & "进")) * G_objService.SB_MyVal(dtData.Rows(i)("InItemVolumn")), 3)
                dtData.Rows(i)(Year(dtDate) & "-" & Month(dtDate) & "-" & Day(dtDate) & "出") = Math.Round(G_objService.SB_MyVal(dtData.Rows(i)(Year(dtDate) & "-" & Month(dtDate) & "-" & Day(dtDate) & "出")) * G_objService.SB_MyVal(dtData.Rows(i)("InItemVolumn")), 3)
                dtData.Rows(i)(Year(dtDate) & "-" & Month(dtDate) & "-" & Day(dtDate) & "存") = Math.Round(G_objService.SB_MyVal(dtData.Rows(i)(Year(dtDate) & "-" & Month(dtDate) & "-" & Day(dtDate) & "存")) * G_objService.SB_MyVal(dtData.Rows(i)("InItemVolumn")), 3)
            Next j
        Next

        WMSDateInStockItemVOL = dtData
    End Function
    ''' <summary>
    ''' Pallet conversion for the per-receipt-line report. Int(x + 1) gives the same result as
    ''' Int(x) + 1 because adding a whole number before flooring shifts the floor by exactly one.
    ''' For example, 25 pieces at 10 per pallet gives Int(3.5) = 3.
    ''' </summary>
    Function WMSDateInStockItemPallet(ByVal bReCaculate As Boolean, ByVal dtDateFrom As Date, ByVal dtDateTo As Date, ByVal strAttSQLIn As String, ByVal strAttSQLOut As String) As DataTable
        Dim dtData As DataTable
        Dim i, j As Integer
        Dim dtDate As Date
        Dim dtDateFromBal As Date
        Dim dPallet, dTotal As Decimal

        dtData = WMSDateInStockItemQty(bReCaculate, dtDateFrom, dtDateTo, strAttSQLIn, strAttSQLOut)
        If dtData Is Nothing Then Return Nothing

        For i = 0 To dtData.Rows.Count - 1
            For j = 0 To DateDiff("d", dtDateFrom, dtDateTo)
                dtDateFromBal = DateAdd(DateInterval.Day, (j - 1), dtDateFrom)
                dtDate = DateAdd(DateInterval.Day, j, dtDateFrom)
                ' The per-pallet count comes from the receipt line itself. A line with no positive
                ' value stays in pieces.
                dPallet = G_objService.SB_MyVal(dtData.Rows(i)("InItemPCSPerPallet"))
                If dPallet > 0 Then
                    dTotal = G_objService.SB_MyVal(dtData.Rows(i)(Year(dtDate) & "-" & Month(dtDate) & "-" & Day(dtDate) & "进"))
                    If dTotal Mod dPallet = 0 Then
                        dtData.Rows(i)(Year(dtDate) & "-" & Month(dtDate) & "-" & Day(dtDate) & "进") = Int(dTotal / dPallet)
                    Else
                        dtData.Rows(i)(Year(dtDate) & "-" & Month(dtDate) & "-" & Day(dtDate) & "进") = Int(dTotal / dPallet + 1)
                    End If
                    dTotal = G_objService.SB_MyVal(dtData.Rows(i)(Year(dtDate) & "-" & Month(dtDate) & "-" & Day(dtDate) & "出"))
                    If dTotal Mod dPallet = 0 Then
                        dtData.Rows(i)(Year(dtDate) & "-" & Month(dtDate) & "-" & Day(dtDate) & "出") = Int(dTotal / dPallet)
                    Else
                        dtData.Rows(i)(Year(dtDate) & "-" & Month(dtDate) & "-" & Day(dtDate) & "出") = Int(dTotal / dPallet + 1)
                    End If
                    dTotal = G_objService.SB_MyVal(dtData.Rows(i)(Year(dtDate) & "-" & Month(dtDate) & "-" & Day(dtDate) & "存"))
                    If dTotal Mod dPallet = 0 Then
                        dtData.Rows(i)(Year(dtDate) & "-" & Month(dtDate) & "-" & Day(dtDate) & "存") = Int(dTotal / dPallet)
                    Else
                        dtData.Rows(i)(Year(dtDate) & "-" & Month(dtDate) & "-" & Day(dtDate) & "存") = Int(dTotal / dPallet + 1)
                    End If
                End If
            Next j
        Next

        WMSDateInStockItemPallet = dtData
    End Function

    ''' <summary>
    ''' Builds one row per receipt line (InItemID) rather than per key. Opening rows come from older
    ''' lines with stock left, and every line received in the range becomes its own row. Shipments
    ''' are added to their line's daily out cell, and the balance is rolled forward. Unlike the
    ''' grouped builder, it neither removes idle rows nor looks up package data.
    ''' </summary>
    Function WMSDateInStockItemQty(ByVal bReCaculate As Boolean, ByVal dtDateFrom As Date, ByVal dtDateTo As Date, ByVal strAttSQLIn As String, ByVal strAttSQLOut As String) As DataTable
        Dim dtData As DataTable
        Dim strSQL As String = ""
        Dim dtRow As DataRow
        Dim rsData As ADODB.Recordset
        Dim bInFind As Boolean = False
        Dim dtDateFromBal As Date
        Dim i, j As Integer
        Dim dtDate, dtInMainDate As Date

        dtData = New DataTable
        bInFind = False
        ' The identity, fee and date columns let a row be traced back to its receipt. OverDate is
        ' filled only for opening rows.
        dtData.Columns.Add("InItemID", Type.GetType("System.String"))
        dtData.Columns.Add("InMainID", Type.GetType("System.String"))
        dtData.Columns.Add("OrderBillID", Type.GetType("System.String"))
        dtData.Columns.Add("InFeeGrpNo", Type.GetType("System.String"))
        dtData.Columns.Add("CustomerNo", Type.GetType("System.String"))
        dtData.Columns.Add("WareHouseNo", Type.GetType("System.String"))
        dtData.Columns.Add("InItemCargoNo", Type.GetType("System.String"))
        dtData.Columns.Add("InMainFlowNo", Type.GetType("System.String"))
        dtData.Columns.Add("WareHouseName", Type.GetType("System.String"))
        dtData.Columns.Add("CustomerName", Type.GetType("System.String"))
        dtData.Columns.Add("MaterialName", Type.GetType("System.String"))
        dtData.Columns.Add("CustomerCode", Type.GetType("System.String"))
        dtData.Columns.Add("InMainDate", Type.GetType("System.String"))
        dtData.Columns.Add("FeeBeginDate", Type.GetType("System.String"))
        dtData.Columns.Add("InItemQty", Type.GetType("System.String"))
        dtData.Columns.Add("InItemWeight", Type.GetType("System.String"))
        dtData.Columns.Add("InItemVolumn", Type.GetType("System.String"))
        dtData.Columns.Add("InItemPCSPerPallet", Type.GetType("System.String"))
        dtData.Columns.Add("OverDate", Type.GetType("System.String"))

        ' The seed balance column for the day before dtDateFrom, read by the rolling loop when j =
        ' 0.
        dtDateFromBal = DateAdd("d", -1, dtDateFrom)
        dtData.Columns.Add(Year(dtDateFromBal) & "-" & Month(dtDateFromBal) & "-" & Day(dtDateFromBal) & "存", Type.GetType("System.String"))

        Try
            '构造动态列
            i = 1
            ' Day columns are created before the optional recalculation. The update only touches
            ' the database, so the order does not affect the table.
            For i = 0 To DateDiff("d", dtDateFrom, dtDateTo)
                dtDate = DateAdd(DateInterval.Day, i, dtDateFrom)
                dtData.Columns.Add(Year(dtDate) & "-" & Month(dtDate) & "-" & Day(dtDate) & "进", Type.GetType("System.String"))
                dtData.Columns.Add(Year(dtDate) & "-" & Month(dtDate) & "-" & Day(dtDate) & "出", Type.GetType("System.String"))
                dtData.Columns.Add(Year(dtDate) & "-" & Month(dtDate) & "-" & Day(dtDate) & "存", Type.GetType("System.String"))
            Next i
            ' This is the same recalculation as in the grouped builder. It must precede the
            ' opening query, which subtracts InItemOutDateQty.
            If bReCaculate Then
                '设定原有数据
                strSQL = "Update WMSInItem Set InItemOutDateQty=ISNULL((Select SUM(OutItemQty) From WMSOutItem,WMSOutMain Where WMSOutItem.OutMainID=WMSOutMain.OutMainID And WMSOutItem.InItemID =WMSInItem.InItemID And WMSOutMain.OutMainDate<'" & G_objService.GetShowDate(dtDateFrom) & "'),0)"
                G_objService.DB_ExecUpdateSQL(strSQL, False)
            End If
            '取日期前的累计库存盘账数据
            strSQL = "SELECT  InItemQty,(InItemQty-InItemOutDateQty) AS InventoryQty,InItemWeight,InItemPCSPerPallet,InItemVolumn,"
            strSQL = strSQL & " WMSInItem.InItemID,WMSInMain.InMainID,WMSInMain.OrderBillID,WMSInMain.InFeeGrpNo,InItemCargoNo,InCustomerNo,WMSInMain.WareHouseNo,InMainDate,FeeBeginDate,OverDate,InMainFlowNo,CustomerCode,InCustomerNo.ObjectNameC AS CustomerName,WMSInMStkN.ObjectNameC AS StockName,WMSItCNo.MaterialNameC"
            strSQL = strSQL & " FROM WMSInMain,MTObject As WMSInMStkN,MTObject As InCustomerNo,MTMaterial As WMSItCNo,WMSInItem WHERE WMSInMain.WareHouseNo *= WMSInMStkN.ObjectNo AND WMSInMain.InCustomerNo *= InCustomerNo.ObjectNo AND WMSInItem.InItemCargoNo = WMSItCNo.MaterialNo AND  WMSInItem.InMainID=WMSInMain.InMainID "

            ' Opening rows are limited to confirmed receipts with WMSInnerType = 10 dated before
            ' dtDateFrom. Here strAttSQLIn is appended after these conditions and must start with
            ' a connective.
            strSQL = strSQL & " And WMSInMain.ConfirmFlag=1 AND WMSInMain.WMSInnerType=10 And InMainDate<'" & G_objService.GetShowDate(dtDateFrom) & "'"
            strSQL = strSQL & " And ((InItemQty-InItemOutDateQty)>0)"
            strSQL = strSQL & strAttSQLIn
            strSQL = strSQL & " Order By WMSInItem.InItemID"
            rsData = G_objService.DB_ExecSelectSQL(strSQL, False)
            While rsData.EOF = False
                ' This repeats the SQL condition on the remaining quantity, so a line is added
                ' only when some stock is left.
                If G_objService.SB_MyVal(rsData.Fields("InventoryQty").Value) > 0 Then
                    dtRow = dtData.NewRow
                    dtRow("InItemID") = G_objService.SB_MyTrim(rsData.Fields("InItemID").Value)
                    dtRow("InMainID") = G_objService.SB_MyTrim(rsData.Fields("InMainID").Value)
                    dtRow("OrderBillID") = G_objService.SB_MyTrim(rsData.Fields("OrderBillID").Value)
                    dtRow("InFeeGrpNo") = G_objService.SB_MyTrim(rsData.Fields("InFeeGrpNo").Value)
                    dtRow("CustomerNo") = G_objService.SB_MyTrim(rsData.Fields("InCustomerNo").Value)
                    dtRow("WareHouseNo") = G_objService.SB_MyTrim(rsData.Fields("WareHouseNo").Value)
                    dtRow("InItemCargoNo") = G_objService.SB_MyTrim(rsData.Fields("InItemCargoNo").Value)
                    dtRow("InMainFlowNo") = G_objService.SB_MyTrim(rsData.Fields("InMainFlowNo").Value)
                    dtRow("WareHouseName") = G_objService.SB_MyTrim(rsData.Fields("StockName").Value)
                    dtRow("CustomerName") = G_objService.SB_MyTrim(rsData.Fields("CustomerName").Value)
                    dtRow("MaterialName") = G_objService.SB_MyTrim(rsData.Fields("MaterialNameC").Value)
                    dtRow("CustomerCode") = G_objService.SB_MyTrim(rsData.Fields("CustomerCode").Value)
                    dtRow("InMainDate") = G_objService.GetShowDate(rsData.Fields("InMainDate").Value)
                    dtRow("FeeBeginDate") = G_objService.GetShowDate(rsData.Fields("FeeBeginDate").Value)
                    dtRow("InItemQty") = G_objService.SB_MyVal(rsData.Fields("InItemQty").Value)
                    dtRow("InItemWeight") = G_objService.SB_MyTrim(rsData.Fields("InItemWeight").Value)
                    dtRow("InItemVolumn") = G_objService.SB_MyTrim(rsData.Fields("InItemVolumn").Value)
                    dtRow("InItemPCSPerPallet") = G_objService.SB_MyTrim(rsData.Fields("InItemPCSPerPallet").Value)
                    dtRow("OverDate") = G_objService.GetShowDate(rsData.Fields("OverDate").Value)
                    ' The line's remaining quantity at the start becomes its seed balance.
                    dtRow(Year(dtDateFromBal) & "-" & Month(dtDateFromBal) & "-" & Day(dtDateFromBal) & "存") = G_objService.SB_MyVal(rsData.Fields("InventoryQty").Value)
                    dtData.Rows.Add(dtRow)
                End If
                rsData.MoveNext()
            End While

            '取入库数量

            strSQL = "SELECT  InItemQty,InItemWeight,InItemPCSPerPallet,InItemVolumn,"
            strSQL = strSQL & " WMSInItem.InItemID,WMSInMain.InMainID,WMSInMain.OrderBillID,WMSInMain.InFeeGrpNo,InItemCargoNo,InCustomerNo,WMSInMain.WareHouseNo,InMainDate,FeeBeginDate,OverDate,InMainFlowNo,CustomerCode,InCustomerNo.ObjectNameC AS CustomerName,WMSInMStkN.ObjectNameC AS StockName,WMSItCNo.MaterialNameC"
            ' Receipts in the range are filtered on the confirmation flag but not on WMSInnerType,
            ' so they can include types the opening query leaves out.
            strSQL = strSQL & " FROM WMSInMain,MTObject As WMSInMStkN,MTObject As InCustomerNo,MTMaterial As WMSItCNo,WMSInItem WHERE WMSInMain.WareHouseNo *= WMSInMStkN.ObjectNo AND WMSInMain.InCustomerNo *= InCustomerNo.ObjectNo AND WMSInItem.InItemCargoNo = WMSItCNo.MaterialNo AND  WMSInItem.InMainID=WMSInMain.InMainID AND WMSInMain.ConfirmFlag=1"
            strSQL = strSQL & " And InMainDate>='" & G_objService.GetShowDate(dtDateFrom) & "'"
            strSQL = strSQL & "And InMainDate<'" & G_objService.GetShowDate(DateAdd(DateInterval.Day, 1, dtDateTo)) & "'"
            strSQL = strSQL & strAttSQLIn
            strSQL = strSQL & " Order By WMSInItem.InItemID"
            rsData = G_objService.DB_ExecSelectSQL(strSQL, False)
            ' Every line received in the range is added as a new row without any matching. Its
            ' date places it after dtDateFrom, so it cannot also be among the opening rows.
            While rsData.EOF = False
                dtRow = dtData.NewRow

                dtRow("InItemID") = G_objService.SB_MyTrim(rsData.Fields("InItemID").Value)
                dtRow("InMainID") = G_objService.SB_MyTrim(rsData.Fields("InMainID").Value)
                dtRow("OrderBillID") = G_objService.SB_MyTrim(rsData.Fields("OrderBillID").Value)
                dtRow("InFeeGrpNo") = G_objService.SB_MyTrim(rsData.Fields("InFeeGrpNo").Value)
                dtRow("CustomerNo") = G_objService.SB_MyTrim(rsData.Fields("InCustomerNo").Value)
                dtRow("WareHouseNo") = G_objService.SB_MyTrim(rsData.Fields("WareHouseNo").Value)
                dtRow("InItemCargoNo") = G_objService.SB_MyTrim(rsData.Fields("InItemCargoNo").Value)
                dtRow("InMainFlowNo") = G_objService.SB_MyTrim(rsData.Fields("InMainFlowNo").Value)
                dtRow("WareHouseName") = G_objService.SB_MyTrim(rsData.Fields("StockName").Value)
                dtRow("CustomerName") = G_objService.SB_MyTrim(rsData.Fields("CustomerName").Value)
                dtRow("MaterialName") = G_objService.SB_MyTrim(rsData.Fields("MaterialNameC").Value)
                dtRow("CustomerCode") = G_objService.SB_MyTrim(rsData.Fields("CustomerCode").Value)
                dtRow("InMainDate") = G_objService.GetShowDate(rsData.Fields("InMainDate").Value)
                dtRow("FeeBeginDate") = G_objService.GetShowDate(rsData.Fields("FeeBeginDate").Value)
                dtRow("InItemQty") = G_objService.SB_MyVal(rsData.Fields("InItemQty").Value)
                dtRow("InItemWeight") = G_objService.SB_MyTrim(rsData.Fields("InItemWeight").Value)
                dtRow("InItemVolumn") = G_objService.SB_MyTrim(rsData.Fields("InItemVolumn").Value)
                dtRow("InItemPCSPerPallet") = G_objService.SB_MyTrim(rsData.Fields("InItemPCSPerPallet").Value)
                dtRow("OverDate") = ""
                ' The quantity goes into the received column for the receipt's own date. Any time
                ' of day is ignored, and the query's range guarantees the column exists.
                dtRow(Year(rsData.Fields("InMainDate").Value) & "-" & Month(rsData.Fields("InMainDate").Value) & "-" & Day(rsData.Fields("InMainDate").Value) & "进") = G_objService.SB_MyVal(rsData.Fields("InItemQty").Value)

                dtData.Rows.Add(dtRow)

                rsData.MoveNext()
            End While

            '取出库数量 减
            strSQL = "Select WMSOutItem.InItemID,OutItemQty,OutMainDate from WMSOutItem,WMSOutMain Where WMSOutItem.OutMainID=WMSOutMain.OutMainID"
            strSQL = strSQL & " And OutMainDate>='" & G_objService.GetShowDate(dtDateFrom) & "'"
            strSQL = strSQL & " And OutMainDate<'" & G_objService.GetShowDate(DateAdd(DateInterval.Day, 1, dtDateTo)) & "'"
            strSQL = strSQL & strAttSQLOut
            strSQL = strSQL & " Order By WMSOutItem.InItemID"

            rsData = G_objService.DB_ExecSelectSQL(strSQL, False)
            While rsData.EOF = False
                ' The shipment's date selects which out column receives the quantity.
                dtInMainDate = rsData.Fields("OutMainDate").Value
                bInFind = False
                For i = 0 To dtData.Rows.Count - 1
                    If dtData.Rows(i)("InItemID") = G_objService.SB_MyTrim(rsData.Fields("InItemID").Value) Then
                        ' Shipments are not grouped here, so quantities are added to the cell. Two
                        ' shipments of 3 and 4 against one line on the same day give 7.
                        dtData.Rows(i)(Year(dtInMainDate) & "-" & Month(dtInMainDate) & "-" & Day(dtInMainDate) & "出") = G_objService.SB_MyVal(dtData.Rows(i)(Year(dtInMainDate) & "-" & Month(dtInMainDate) & "-" & Day(dtInMainDate) & "出")) + G_objService.SB_MyVal(rsData.Fields("OutItemQty").Value)
                        bInFind = True
                        Exit For
                    End If
                Next
                ' A shipment against a line that is not in the table, such as one fully shipped
                ' before the start or excluded by the filters, is only logged.
                If bInFind = False Then
                    G_objService.Sys_WriteDebug("WMSAnalysis_WMSDayOutStock", "Not in List 计算那天存----" & G_objService.SB_MyVal(rsData.Fields("OutItemQty").Value))
                End If
                rsData.MoveNext()
            End While

            '第一天加
            For i = 0 To dtData.Rows.Count - 1
                For j = 0 To DateDiff("d", dtDateFrom, dtDateTo)
                    dtDateFromBal = DateAdd(DateInterval.Day, (j - 1), dtDateFrom)
                    dtDate = DateAdd(DateInterval.Day, j, dtDateFrom)
                    dtData.Rows(i)(Year(dtDate) & "-" & Month(dtDate) & "-" & Day(dtDate) & "存") = G_objService.SB_MyVal(dtData.Rows(i)(Year(dtDateFromBal) & "-" & Month(dtDateFromBal) & "-" & Day(dtDateFromBal) & "存")) + G_objService.SB_MyVal(dtData.Rows(i)(Year(dtDate) & "-" & Month(dtDate) & "-" & Day(dtDate) & "进")) - G_objService.SB_MyVal(dtData.Rows(i)(Year(dtDate) & "-" & Month(dtDate) & "-" & Day(dtDate) & "出"))
                Next
            Next

            WMSDateInStockItemQty = dtData
        Catch ex As Exception
            ' Any failure is logged, and the caller receives Nothing instead of a partial table.
            G_objService.Sys_WriteDebug("WMSAnalysis_WMSDayOutStock", ex.ToString)
            WMSDateInStockItemQty = Nothing
        End Try
    End Function
End Module
