' Loads one stored fee-composition row from the WMSOPStkFeeMakeItem table into the fields of this
' partial class, keyed by StkFeeMakeItemID. LoadDataFromDB runs a single SELECT through
' G_objService and returns False when no row matches. Otherwise it copies each column into the
' class field of matching name, passing numeric columns through SB_MyVal and the warehouse code
' through SB_MyTrim. The row holds four ID columns, five monthly totals, 31 numbered slots of six
' values each, 31 numbered pairs of cost values and one text column. Any runtime error after the
' handler is armed is appended to strErrorMsg, the recordset is closed if it is still open, and
' the function reports False.
Imports System.Math
Imports System.DateTime
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.ControlChars
Imports ADODB
Imports CalvoBex

Partial Public Class WMSOPStkFeeMakeItem
    Inherits SysBaseCargo


    '读数据
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

        ' The handler is armed before anything else, so a failure in the query call or in any of
        ' the column reads jumps straight to ErrorHandle instead of escaping to the caller.
        ' Callers therefore only ever see True or False, with the error text kept in strErrorMsg.
        On Error GoTo ErrorHandle

        ' The recordset starts as Nothing so the handler can tell whether the query ever returned
        ' an object. If DB_ExecSelectSQL itself raises, objRecord stays Nothing, and the handler's
        ' Nothing test keeps it from touching a missing object.
        Dim objRecord As Recordset = Nothing
        ' The Integer key is joined into the SQL text as its decimal digits, so a key of 1025
        ' gives a WHERE clause of StkFeeMakeItemID = 1025, and a negative key such as -5 becomes
        ' "= -5". Select * brings back every column, and the reads below pick them by name, so
        ' column order in the table does not matter. Each named column must exist, though, or the
        ' lookup raises and control goes to the handler.
        objRecord = G_objService.DB_ExecSelectSQL("Select * From WMSOPStkFeeMakeItem Where StkFeeMakeItemID = " & lKey & "", False)
        ' EOF straight after opening means no row has this ID. The function then returns before
        ' any field is assigned, so every class field keeps whatever value it held before the
        ' call.
        If objRecord.EOF Then
            ' The recordset is closed here because the early Return bypasses the Close near the
            ' end of the method and the handler. Without it, an empty result would leave an open
            ' recordset behind on every miss.
            objRecord.Close()
            ' False on this path means only that no row was found. strErrorMsg is not touched,
            ' which lets a caller tell a missing row from a failed read by checking that text.
            Return False '返回
        End If

        ' The return value is set to True before the columns are read, and the success path leaves
        ' the method by Exit Function without setting it again. If a later read raises, the
        ' handler's Return False replaces this value. Fields assigned before the failing column
        ' keep their new values, though, and the rest keep their old ones, so a failed load can
        ' leave the object partly refreshed.
        LoadDataFromDB = True

        ' Every numeric column from here on goes through the same SB_MyVal call on the raw field
        ' Value before being stored. Whatever that call does with nulls or text applies equally to
        ' the IDs, totals, slot values and cost pairs.
        lStkFeeMakeItemID = G_objService.SB_MyVal(objRecord.Fields("StkFeeMakeItemID").Value)  '费用组成ID
        lStkFeeMakeID = G_objService.SB_MyVal(objRecord.Fields("StkFeeMakeID").Value)  '月度ID
        ' InItemID and OrderFeeID are two separate columns read into two separate fields, even
        ' though they share the same trailing note.
        lInItemID = G_objService.SB_MyVal(objRecord.Fields("InItemID").Value)  '入库关联ID
        lOrderFeeID = G_objService.SB_MyVal(objRecord.Fields("OrderFeeID").Value)  '入库关联ID
        ' These five columns are per-row totals and are read once each, unlike the numbered
        ' columns below, which repeat per slot.
        cTotalInWT = G_objService.SB_MyVal(objRecord.Fields("TotalInWT").Value)  '本月入仓量
        cTotalOutWT = G_objService.SB_MyVal(objRecord.Fields("TotalOutWT").Value)  '本月出仓量
        cTotalStkWT = G_objService.SB_MyVal(objRecord.Fields("TotalStkWT").Value)  '本月末库存
        ' TotalFeeCost is a stored column like the others. This method only copies it and does not
        ' work it out from the FeeTotalCost pairs further down.
        cTotalFeeCost = G_objService.SB_MyVal(objRecord.Fields("TotalFeeCost").Value)  '往期计算费
        ' TotalFee is likewise copied as stored. Nothing here checks that it agrees with the sum
        ' of the FeeTotal slot columns.
        cTotalFee = G_objService.SB_MyVal(objRecord.Fields("TotalFee").Value)  '本月入公司费用合计
        ' Slot 1 begins the repeating block. Each slot n, from 1 to 31, reads the same six columns
        ' in the same order: InWTn, OutWTn, StkWTn, StkDayn, UnitPrin and FeeTotaln. Adding or
        ' renaming a slot column means changing all 31 groups and the matching fields together.
        cInWT1 = G_objService.SB_MyVal(objRecord.Fields("InWT1").Value)  '入库量1
        cOutWT1 = G_objService.SB_MyVal(objRecord.Fields("OutWT1").Value)  '出库量1
        ' The in-stock amount for the slot is read from its own column, not worked out here from
        ' the in and out amounts just read. The three can only disagree if the stored data does.
        cStkWT1 = G_objService.SB_MyVal(objRecord.Fields("StkWT1").Value)  '在库量1
        ' StkDay columns go into fields with the l prefix, like the ID fields, while the weight,
        ' price and fee columns go into c-prefixed fields. All of them still pass through SB_MyVal
        ' first.
        lStkDay1 = G_objService.SB_MyVal(objRecord.Fields("StkDay1").Value)  '库龄1
        ' The unit price is copied as stored. This method does no multiplication of price by
        ' weight or days.
        cUnitPri1 = G_objService.SB_MyVal(objRecord.Fields("UnitPri1").Value)  '单价1
        ' FeeTotal for each slot is likewise copied as stored, not worked out from UnitPri, StkWT
        ' or StkDay.
        cFeeTotal1 = G_objService.SB_MyVal(objRecord.Fields("FeeTotal1").Value)  '费用总计1
        ' Slot 2 repeats slot 1's six-column pattern with the suffix 2. The same holds for each
        ' later slot up to 31, so a mistyped suffix in any one group would load a value into the
        ' wrong slot without raising an error, as long as the column exists.
        cInWT2 = G_objService.SB_MyVal(objRecord.Fields("InWT2").Value)  '入库量2
        cOutWT2 = G_objService.SB_MyVal(objRecord.Fields("OutWT2").Value)  '出库量2
        cStkWT2 = G_objService.SB_MyVal(objRecord.Fields("StkWT2").Value)  '在库量2
        lStkDay2 = G_objService.SB_MyVal(objRecord.Fields("StkDay2").Value)  '库龄2
        cUnitPri2 = G_objService.SB_MyVal(objRecord.Fields("UnitPri2").Value)  '单价2
        cFeeTotal2 = G_objService.SB_MyVal(objRecord.Fields("FeeTotal2").Value)  '费用总计2
        cInWT3 = G_objService.SB_MyVal(objRecord.Fields("InWT3").Value)  '入库量3
        cOutWT3 = G_objService.SB_MyVal(objRecord.Fields("OutWT3").Value)  '出库量3
        cStkWT3 = G_objService.SB_MyVal(objRecord.Fields("StkWT3").Value)  '在库量3
        lStkDay3 = G_objService.SB_MyVal(objRecord.Fields("StkDay3").Value)  '库龄3
        cUnitPri3 = G_objService.SB_MyVal(objRecord.Fields("UnitPri3").Value)  '单价3
        cFeeTotal3 = G_objService.SB_MyVal(objRecord.Fields("FeeTotal3").Value)  '费用总计3
        cInWT4 = G_objService.SB_MyVal(objRecord.Fields("InWT4").Value)  '入库量4
        cOutWT4 = G_objService.SB_MyVal(objRecord.Fields("OutWT4").Value)  '出库量4
        cStkWT4 = G_objService.SB_MyVal(objRecord.Fields("StkWT4").Value)  '在库量4
        lStkDay4 = G_objService.SB_MyVal(objRecord.Fields("StkDay4").Value)  '库龄4
        cUnitPri4 = G_objService.SB_MyVal(objRecord.Fields("UnitPri4").Value)  '单价4
        cFeeTotal4 = G_objService.SB_MyVal(objRecord.Fields("FeeTotal4").Value)  '费用总计4
        cInWT5 = G_objService.SB_MyVal(objRecord.Fields("InWT5").Value)  '入库量5
        cOutWT5 = G_objService.SB_MyVal(objRecord.Fields("OutWT5").Value)  '出库量5
        cStkWT5 = G_objService.SB_MyVal(objRecord.Fields("StkWT5").Value)  '在库量5
        lStkDay5 = G_objService.SB_MyVal(objRecord.Fields("StkDay5").Value)  '库龄5
        cUnitPri5 = G_objService.SB_MyVal(objRecord.Fields("UnitPri5").Value)  '单价5
        cFeeTotal5 = G_objService.SB_MyVal(objRecord.Fields("FeeTotal5").Value)  '费用总计5
        cInWT6 = G_objService.SB_MyVal(objRecord.Fields("InWT6").Value)  '入库量6
        cOutWT6 = G_objService.SB_MyVal(objRecord.Fields("OutWT6").Value)  '出库量6
        cStkWT6 = G_objService.SB_MyVal(objRecord.Fields("StkWT6").Value)  '在库量6
        lStkDay6 = G_objService.SB_MyVal(objRecord.Fields("StkDay6").Value)  '库龄6
        cUnitPri6 = G_objService.SB_MyVal(objRecord.Fields("UnitPri6").Value)  '单价6
        cFeeTotal6 = G_objService.SB_MyVal(objRecord.Fields("FeeTotal6").Value)  '费用总计6
        cInWT7 = G_objService.SB_MyVal(objRecord.Fields("InWT7").Value)  '入库量7
        cOutWT7 = G_objService.SB_MyVal(objRecord.Fields("OutWT7").Value)  '出库量7
        cStkWT7 = G_objService.SB_MyVal(objRecord.Fields("StkWT7").Value)  '在库量7
        lStkDay7 = G_objService.SB_MyVal(objRecord.Fields("StkDay7").Value)  '库龄7
        cUnitPri7 = G_objService.SB_MyVal(objRecord.Fields("UnitPri7").Value)  '单价7
        cFeeTotal7 = G_objService.SB_MyVal(objRecord.Fields("FeeTotal7").Value)  '费用总计7
        cInWT8 = G_objService.SB_MyVal(objRecord.Fields("InWT8").Value)  '入库量8
        cOutWT8 = G_objService.SB_MyVal(objRecord.Fields("OutWT8").Value)  '出库量8
        cStkWT8 = G_objService.SB_MyVal(objRecord.Fields("StkWT8").Value)  '在库量8
        lStkDay8 = G_objService.SB_MyVal(objRecord.Fields("StkDay8").Value)  '库龄8
        cUnitPri8 = G_objService.SB_MyVal(objRecord.Fields("UnitPri8").Value)  '单价8
        cFeeTotal8 = G_objService.SB_MyVal(objRecord.Fields("FeeTotal8").Value)  '费用总计8
        cInWT9 = G_objService.SB_MyVal(objRecord.Fields("InWT9").Value)  '入库量9
        cOutWT9 = G_objService.SB_MyVal(objRecord.Fields("OutWT9").Value)  '出库量9
        cStkWT9 = G_objService.SB_MyVal(objRecord.Fields("StkWT9").Value)  '在库量9
        lStkDay9 = G_objService.SB_MyVal(objRecord.Fields("StkDay9").Value)  '库龄9
        cUnitPri9 = G_objService.SB_MyVal(objRecord.Fields("UnitPri9").Value)  '单价9
        cFeeTotal9 = G_objService.SB_MyVal(objRecord.Fields("FeeTotal9").Value)  '费用总计9
        cInWT10 = G_objService.SB_MyVal(objRecord.Fields("InWT10").Value)  '入库量10
        cOutWT10 = G_objService.SB_MyVal(objRecord.Fields("OutWT10").Value)  '出库量10
        cStkWT10 = G_objService.SB_MyVal(objRecord.Fields("StkWT10").Value)  '在库量10
        lStkDay10 = G_objService.SB_MyVal(objRecord.Fields("StkDay10").Value)  '库龄10
        cUnitPri10 = G_objService.SB_MyVal(objRecord.Fields("UnitPri10").Value)  '单价10
        cFeeTotal10 = G_objService.SB_MyVal(objRecord.Fields("FeeTotal10").Value)  '费用总计10
        cInWT11 = G_objService.SB_MyVal(objRecord.Fields("InWT11").Value)  '入库量11
        cOutWT11 = G_objService.SB_MyVal(objRecord.Fields("OutWT11").Value)  '出库量11
        cStkWT11 = G_objService.SB_MyVal(objRecord.Fields("StkWT11").Value)  '在库量11
        lStkDay11 = G_objService.SB_MyVal(objRecord.Fields("StkDay11").Value)  '库龄11
        cUnitPri11 = G_objService.SB_MyVal(objRecord.Fields("UnitPri11").Value)  '单价11
        cFeeTotal11 = G_objService.SB_MyVal(objRecord.Fields("FeeTotal11").Value)  '费用总计11
        ' Slots 12 onward continue the pattern unchanged. The code has no loop and no array, so
        ' the 31 groups are read in a fixed sequence, and any error stops the read at the exact
        ' column where it occurs.
        cInWT12 = G_objService.SB_MyVal(objRecord.Fields("InWT12").Value)  '入库量12
        cOutWT12 = G_objService.SB_MyVal(objRecord.Fields("OutWT12").Value)  '出库量12
        cStkWT12 = G_objService.SB_MyVal(objRecord.Fields("StkWT12").Value)  '在库量12
        lStkDay12 = G_objService.SB_MyVal(objRecord.Fields("StkDay12").Value)  '库龄12
        cUnitPri12 = G_objService.SB_MyVal(objRecord.Fields("UnitPri12").Value)  '单价12
        cFeeTotal12 = G_objService.SB_MyVal(objRecord.Fields("FeeTotal12").Value)  '费用总计12
        cInWT13 = G_objService.SB_MyVal(objRecord.Fields("InWT13").Value)  '入库量13
        cOutWT13 = G_objService.SB_MyVal(objRecord.Fields("OutWT13").Value)  '出库量13
        cStkWT13 = G_objService.SB_MyVal(objRecord.Fields("StkWT13").Value)  '在库量13
        lStkDay13 = G_objService.SB_MyVal(objRecord.Fields("StkDay13").Value)  '库龄13
        cUnitPri13 = G_objService.SB_MyVal(objRecord.Fields("UnitPri13").Value)  '单价13
        cFeeTotal13 = G_objService.SB_MyVal(objRecord.Fields("FeeTotal13").Value)  '费用总计13
        cInWT14 = G_objService.SB_MyVal(objRecord.Fields("InWT14").Value)  '入库量14
        cOutWT14 = G_objService.SB_MyVal(objRecord.Fields("OutWT14").Value)  '出库量14
        cStkWT14 = G_objService.SB_MyVal(objRecord.Fields("StkWT14").Value)  '在库量14
        lStkDay14 = G_objService.SB_MyVal(objRecord.Fields("StkDay14").Value)  '库龄14
        cUnitPri14 = G_objService.SB_MyVal(objRecord.Fields("UnitPri14").Value)  '单价14
        cFeeTotal14 = G_objService.SB_MyVal(objRecord.Fields("FeeTotal14").Value)  '费用总计14
        cInWT15 = G_objService.SB_MyVal(objRecord.Fields("InWT15").Value)  '入库量15
        cOutWT15 = G_objService.SB_MyVal(objRecord.Fields("OutWT15").Value)  '出库量15
        cStkWT15 = G_objService.SB_MyVal(objRecord.Fields("StkWT15").Value)  '在库量15
        lStkDay15 = G_objService.SB_MyVal(objRecord.Fields("StkDay15").Value)  '库龄15
        cUnitPri15 = G_objService.SB_MyVal(objRecord.Fields("UnitPri15").Value)  '单价15
        cFeeTotal15 = G_objService.SB_MyVal(objRecord.Fields("FeeTotal15").Value)  '费用总计15
        cInWT16 = G_objService.SB_MyVal(objRecord.Fields("InWT16").Value)  '入库量16
        cOutWT16 = G_objService.SB_MyVal(objRecord.Fields("OutWT16").Value)  '出库量16
        cStkWT16 = G_objService.SB_MyVal(objRecord.Fields("StkWT16").Value)  '在库量16
        lStkDay16 = G_objService.SB_MyVal(objRecord.Fields("StkDay16").Value)  '库龄16
        cUnitPri16 = G_objService.SB_MyVal(objRecord.Fields("UnitPri16").Value)  '单价16
        cFeeTotal16 = G_objService.SB_MyVal(objRecord.Fields("FeeTotal16").Value)  '费用总计16
        cInWT17 = G_objService.SB_MyVal(objRecord.Fields("InWT17").Value)  '入库量17
        cOutWT17 = G_objService.SB_MyVal(objRecord.Fields("OutWT17").Value)  '出库量17
        cStkWT17 = G_objService.SB_MyVal(objRecord.Fields("StkWT17").Value)  '在库量17
        lStkDay17 = G_objService.SB_MyVal(objRecord.Fields("StkDay17").Value)  '库龄17
        cUnitPri17 = G_objService.SB_MyVal(objRecord.Fields("UnitPri17").Value)  '单价17
        cFeeTotal17 = G_objService.SB_MyVal(objRecord.Fields("FeeTotal17").Value)  '费用总计17
        cInWT18 = G_objService.SB_MyVal(objRecord.Fields("InWT18").Value)  '入库量18
        cOutWT18 = G_objService.SB_MyVal(objRecord.Fields("OutWT18").Value)  '出库量18
        cStkWT18 = G_objService.SB_MyVal(objRecord.Fields("StkWT18").Value)  '在库量18
        lStkDay18 = G_objService.SB_MyVal(objRecord.Fields("StkDay18").Value)  '库龄18
        cUnitPri18 = G_objService.SB_MyVal(objRecord.Fields("UnitPri18").Value)  '单价18
        cFeeTotal18 = G_objService.SB_MyVal(objRecord.Fields("FeeTotal18").Value)  '费用总计18
        cInWT19 = G_objService.SB_MyVal(objRecord.Fields("InWT19").Value)  '入库量19
        cOutWT19 = G_objService.SB_MyVal(objRecord.Fields("OutWT19").Value)  '出库量19
        cStkWT19 = G_objService.SB_MyVal(objRecord.Fields("StkWT19").Value)  '在库量19
        lStkDay19 = G_objService.SB_MyVal(objRecord.Fields("StkDay19").Value)  '库龄19
        cUnitPri19 = G_objService.SB_MyVal(objRecord.Fields("UnitPri19").Value)  '单价19
        cFeeTotal19 = G_objService.SB_MyVal(objRecord.Fields("FeeTotal19").Value)  '费用总计19
        cInWT20 = G_objService.SB_MyVal(objRecord.Fields("InWT20").Value)  '入库量20
        cOutWT20 = G_objService.SB_MyVal(objRecord.Fields("OutWT20").Value)  '出库量20
        cStkWT20 = G_objService.SB_MyVal(objRecord.Fields("StkWT20").Value)  '在库量20
        lStkDay20 = G_objService.SB_MyVal(objRecord.Fields("StkDay20").Value)  '库龄20
        cUnitPri20 = G_objService.SB_MyVal(objRecord.Fields("UnitPri20").Value)  '单价20
        cFeeTotal20 = G_objService.SB_MyVal(objRecord.Fields("FeeTotal20").Value)  '费用总计20
        cInWT21 = G_objService.SB_MyVal(objRecord.Fields("InWT21").Value)  '入库量21
        cOutWT21 = G_objService.SB_MyVal(objRecord.Fields("OutWT21").Value)  '出库量21
        cStkWT21 = G_objService.SB_MyVal(objRecord.Fields("StkWT21").Value)  '在库量21
        lStkDay21 = G_objService.SB_MyVal(objRecord.Fields("StkDay21").Value)  '库龄21
        cUnitPri21 = G_objService.SB_MyVal(objRecord.Fields("UnitPri21").Value)  '单价21
        cFeeTotal21 = G_objService.SB_MyVal(objRecord.Fields("FeeTotal21").Value)  '费用总计21
        cInWT22 = G_objService.SB_MyVal(objRecord.Fields("InWT22").Value)  '入库量22
        cOutWT22 = G_objService.SB_MyVal(objRecord.Fields("OutWT22").Value)  '出库量22
        cStkWT22 = G_objService.SB_MyVal(objRecord.Fields("StkWT22").Value)  '在库量22
        lStkDay22 = G_objService.SB_MyVal(objRecord.Fields("StkDay22").Value)  '库龄22
        cUnitPri22 = G_objService.SB_MyVal(objRecord.Fields("UnitPri22").Value)  '单价22
        cFeeTotal22 = G_objService.SB_MyVal(objRecord.Fields("FeeTotal22").Value)  '费用总计22
        cInWT23 = G_objService.SB_MyVal(objRecord.Fields("InWT23").Value)  '入库量23
        cOutWT23 = G_objService.SB_MyVal(objRecord.Fields("OutWT23").Value)  '出库量23
        cStkWT23 = G_objService.SB_MyVal(objRecord.Fields("StkWT23").Value)  '在库量23
        lStkDay23 = G_objService.SB_MyVal(objRecord.Fields("StkDay23").Value)  '库龄23
        cUnitPri23 = G_objService.SB_MyVal(objRecord.Fields("UnitPri23").Value)  '单价23
        cFeeTotal23 = G_objService.SB_MyVal(objRecord.Fields("FeeTotal23").Value)  '费用总计23
        cInWT24 = G_objService.SB_MyVal(objRecord.Fields("InWT24").Value)  '入库量24
        cOutWT24 = G_objService.SB_MyVal(objRecord.Fields("OutWT24").Value)  '出库量24
        cStkWT24 = G_objService.SB_MyVal(objRecord.Fields("StkWT24").Value)  '在库量24
        lStkDay24 = G_objService.SB_MyVal(objRecord.Fields("StkDay24").Value)  '库龄24
        cUnitPri24 = G_objService.SB_MyVal(objRecord.Fields("UnitPri24").Value)  '单价24
        cFeeTotal24 = G_objService.SB_MyVal(objRecord.Fields("FeeTotal24").Value)  '费用总计24
        cInWT25 = G_objService.SB_MyVal(objRecord.Fields("InWT25").Value)  '入库量25
        cOutWT25 = G_objService.SB_MyVal(objRecord.Fields("OutWT25").Value)  '出库量25
        cStkWT25 = G_objService.SB_MyVal(objRecord.Fields("StkWT25").Value)  '在库量25
        lStkDay25 = G_objService.SB_MyVal(objRecord.Fields("StkDay25").Value)  '库龄25
        cUnitPri25 = G_objService.SB_MyVal(objRecord.Fields("UnitPri25").Value)  '单价25
        cFeeTotal25 = G_objService.SB_MyVal(objRecord.Fields("FeeTotal25").Value)  '费用总计25
        cInWT26 = G_objService.SB_MyVal(objRecord.Fields("InWT26").Value)  '入库量26
        cOutWT26 = G_objService.SB_MyVal(objRecord.Fields("OutWT26").Value)  '出库量26
        cStkWT26 = G_objService.SB_MyVal(objRecord.Fields("StkWT26").Value)  '在库量26
        lStkDay26 = G_objService.SB_MyVal(objRecord.Fields("StkDay26").Value)  '库龄26
        cUnitPri26 = G_objService.SB_MyVal(objRecord.Fields("UnitPri26").Value)  '单价26
        cFeeTotal26 = G_objService.SB_MyVal(objRecord.Fields("FeeTotal26").Value)  '费用总计26
        cInWT27 = G_objService.SB_MyVal(objRecord.Fields("InWT27").Value)  '入库量27
        cOutWT27 = G_objService.SB_MyVal(objRecord.Fields("OutWT27").Value)  '出库量27
        cStkWT27 = G_objService.SB_MyVal(objRecord.Fields("StkWT27").Value)  '在库量27
        lStkDay27 = G_objService.SB_MyVal(objRecord.Fields("StkDay27").Value)  '库龄27
        cUnitPri27 = G_objService.SB_MyVal(objRecord.Fields("UnitPri27").Value)  '单价27
        cFeeTotal27 = G_objService.SB_MyVal(objRecord.Fields("FeeTotal27").Value)  '费用总计27
        cInWT28 = G_objService.SB_MyVal(objRecord.Fields("InWT28").Value)  '入库量28
        cOutWT28 = G_objService.SB_MyVal(objRecord.Fields("OutWT28").Value)  '出库量28
        cStkWT28 = G_objService.SB_MyVal(objRecord.Fields("StkWT28").Value)  '在库量28
        lStkDay28 = G_objService.SB_MyVal(objRecord.Fields("StkDay28").Value)  '库龄28
        cUnitPri28 = G_objService.SB_MyVal(objRecord.Fields("UnitPri28").Value)  '单价28
        cFeeTotal28 = G_objService.SB_MyVal(objRecord.Fields("FeeTotal28").Value)  '费用总计28
        cInWT29 = G_objService.SB_MyVal(objRecord.Fields("InWT29").Value)  '入库量29
        cOutWT29 = G_objService.SB_MyVal(objRecord.Fields("OutWT29").Value)  '出库量29
        cStkWT29 = G_objService.SB_MyVal(objRecord.Fields("StkWT29").Value)  '在库量29
        lStkDay29 = G_objService.SB_MyVal(objRecord.Fields("StkDay29").Value)  '库龄29
        cUnitPri29 = G_objService.SB_MyVal(objRecord.Fields("UnitPri29").Value)  '单价29
        cFeeTotal29 = G_objService.SB_MyVal(objRecord.Fields("FeeTotal29").Value)  '费用总计29
        cInWT30 = G_objService.SB_MyVal(objRecord.Fields("InWT30").Value)  '入库量30
        cOutWT30 = G_objService.SB_MyVal(objRecord.Fields("OutWT30").Value)  '出库量30
        cStkWT30 = G_objService.SB_MyVal(objRecord.Fields("StkWT30").Value)  '在库量30
        lStkDay30 = G_objService.SB_MyVal(objRecord.Fields("StkDay30").Value)  '库龄30
        cUnitPri30 = G_objService.SB_MyVal(objRecord.Fields("UnitPri30").Value)  '单价30
        cFeeTotal30 = G_objService.SB_MyVal(objRecord.Fields("FeeTotal30").Value)  '费用总计30
        ' Slot 31 is the last numbered slot. No columns past suffix 31 are read, so a table
        ' holding more would have them ignored here.
        cInWT31 = G_objService.SB_MyVal(objRecord.Fields("InWT31").Value)  '入库量31
        cOutWT31 = G_objService.SB_MyVal(objRecord.Fields("OutWT31").Value)  '出库量31
        cStkWT31 = G_objService.SB_MyVal(objRecord.Fields("StkWT31").Value)  '在库量31
        lStkDay31 = G_objService.SB_MyVal(objRecord.Fields("StkDay31").Value)  '库龄31
        cUnitPri31 = G_objService.SB_MyVal(objRecord.Fields("UnitPri31").Value)  '单价31
        cFeeTotal31 = G_objService.SB_MyVal(objRecord.Fields("FeeTotal31").Value)  '费用总计31
        ' A second numbered block starts here, with two columns per index, UnitPriCostn and
        ' FeeTotalCostn, for n from 1 to 31. It runs parallel to the slot block above and is read
        ' only after all 31 six-column groups have loaded.
        cUnitPriCost1 = G_objService.SB_MyVal(objRecord.Fields("UnitPriCost1").Value)  '按库存计算价格
        ' The cost fee for each index is copied as stored, with no link in this method to the
        ' UnitPriCost value read just before it.
        cFeeTotalCost1 = G_objService.SB_MyVal(objRecord.Fields("FeeTotalCost1").Value)  '费用数
        cUnitPriCost2 = G_objService.SB_MyVal(objRecord.Fields("UnitPriCost2").Value)  '按库存计算价格
        cFeeTotalCost2 = G_objService.SB_MyVal(objRecord.Fields("FeeTotalCost2").Value)  '费用数
        cUnitPriCost3 = G_objService.SB_MyVal(objRecord.Fields("UnitPriCost3").Value)  '按库存计算价格
        cFeeTotalCost3 = G_objService.SB_MyVal(objRecord.Fields("FeeTotalCost3").Value)  '费用数
        cUnitPriCost4 = G_objService.SB_MyVal(objRecord.Fields("UnitPriCost4").Value)  '按库存计算价格
        cFeeTotalCost4 = G_objService.SB_MyVal(objRecord.Fields("FeeTotalCost4").Value)  '费用数
        cUnitPriCost5 = G_objService.SB_MyVal(objRecord.Fields("UnitPriCost5").Value)  '按库存计算价格
        cFeeTotalCost5 = G_objService.SB_MyVal(objRecord.Fields("FeeTotalCost5").Value)  '费用数
        cUnitPriCost6 = G_objService.SB_MyVal(objRecord.Fields("UnitPriCost6").Value)  '按库存计算价格
        cFeeTotalCost6 = G_objService.SB_MyVal(objRecord.Fields("FeeTotalCost6").Value)  '费用数
        cUnitPriCost7 = G_objService.SB_MyVal(objRecord.Fields("UnitPriCost7").Value)  '按库存计算价格
        cFeeTotalCost7 = G_objService.SB_MyVal(objRecord.Fields("FeeTotalCost7").Value)  '费用数
        cUnitPriCost8 = G_objService.SB_MyVal(objRecord.Fields("UnitPriCost8").Value)  '按库存计算价格
        cFeeTotalCost8 = G_objService.SB_MyVal(objRecord.Fields("FeeTotalCost8").Value)  '费用数
        cUnitPriCost9 = G_objService.SB_MyVal(objRecord.Fields("UnitPriCost9").Value)  '按库存计算价格
        cFeeTotalCost9 = G_objService.SB_MyVal(objRecord.Fields("FeeTotalCost9").Value)  '费用数
        cUnitPriCost10 = G_objService.SB_MyVal(objRecord.Fields("UnitPriCost10").Value)  '按库存计算价格
        cFeeTotalCost10 = G_objService.SB_MyVal(objRecord.Fields("FeeTotalCost10").Value)  '费用数
        cUnitPriCost11 = G_objService.SB_MyVal(objRecord.Fields("UnitPriCost11").Value)  '按库存计算价格
        cFeeTotalCost11 = G_objService.SB_MyVal(objRecord.Fields("FeeTotalCost11").Value)  '费用数
        cUnitPriCost12 = G_objService.SB_MyVal(objRecord.Fields("UnitPriCost12").Value)  '按库存计算价格
        cFeeTotalCost12 = G_objService.SB_MyVal(objRecord.Fields("FeeTotalCost12").Value)  '费用数
        cUnitPriCost13 = G_objService.SB_MyVal(objRecord.Fields("UnitPriCost13").Value)  '按库存计算价格
        cFeeTotalCost13 = G_objService.SB_MyVal(objRecord.Fields("FeeTotalCost13").Value)  '费用数
        cUnitPriCost14 = G_objService.SB_MyVal(objRecord.Fields("UnitPriCost14").Value)  '按库存计算价格
        cFeeTotalCost14 = G_objService.SB_MyVal(objRecord.Fields("FeeTotalCost14").Value)  '费用数
        cUnitPriCost15 = G_objService.SB_MyVal(objRecord.Fields("UnitPriCost15").Value)  '按库存计算价格
        cFeeTotalCost15 = G_objService.SB_MyVal(objRecord.Fields("FeeTotalCost15").Value)  '费用数
        cUnitPriCost16 = G_objService.SB_MyVal(objRecord.Fields("UnitPriCost16").Value)  '按库存计算价格
        cFeeTotalCost16 = G_objService.SB_MyVal(objRecord.Fields("FeeTotalCost16").Value)  '费用数
        cUnitPriCost17 = G_objService.SB_MyVal(objRecord.Fields("UnitPriCost17").Value)  '按库存计算价格
        cFeeTotalCost17 = G_objService.SB_MyVal(objRecord.Fields("FeeTotalCost17").Value)  '费用数
        cUnitPriCost18 = G_objService.SB_MyVal(objRecord.Fields("UnitPriCost18").Value)  '按库存计算价格
        cFeeTotalCost18 = G_objService.SB_MyVal(objRecord.Fields("FeeTotalCost18").Value)  '费用数
        cUnitPriCost19 = G_objService.SB_MyVal(objRecord.Fields("UnitPriCost19").Value)  '按库存计算价格
        cFeeTotalCost19 = G_objService.SB_MyVal(objRecord.Fields("FeeTotalCost19").Value)  '费用数
        cUnitPriCost20 = G_objService.SB_MyVal(objRecord.Fields("UnitPriCost20").Value)  '按库存计算价格
        cFeeTotalCost20 = G_objService.SB_MyVal(objRecord.Fields("FeeTotalCost20").Value)  '费用数
        cUnitPriCost21 = G_objService.SB_MyVal(objRecord.Fields("UnitPriCost21").Value)  '按库存计算价格
        cFeeTotalCost21 = G_objService.SB_MyVal(objRecord.Fields("FeeTotalCost21").Value)  '费用数
        cUnitPriCost22 = G_objService.SB_MyVal(objRecord.Fields("UnitPriCost22").Value)  '按库存计算价格
        cFeeTotalCost22 = G_objService.SB_MyVal(objRecord.Fields("FeeTotalCost22").Value)  '费用数
        cUnitPriCost23 = G_objService.SB_MyVal(objRecord.Fields("UnitPriCost23").Value)  '按库存计算价格
        cFeeTotalCost23 = G_objService.SB_MyVal(objRecord.Fields("FeeTotalCost23").Value)  '费用数
        cUnitPriCost24 = G_objService.SB_MyVal(objRecord.Fields("UnitPriCost24").Value)  '按库存计算价格
        cFeeTotalCost24 = G_objService.SB_MyVal(objRecord.Fields("FeeTotalCost24").Value)  '费用数
        cUnitPriCost25 = G_objService.SB_MyVal(objRecord.Fields("UnitPriCost25").Value)  '按库存计算价格
        cFeeTotalCost25 = G_objService.SB_MyVal(objRecord.Fields("FeeTotalCost25").Value)  '费用数
        cUnitPriCost26 = G_objService.SB_MyVal(objRecord.Fields("UnitPriCost26").Value)  '按库存计算价格
        cFeeTotalCost26 = G_objService.SB_MyVal(objRecord.Fields("FeeTotalCost26").Value)  '费用数
        cUnitPriCost27 = G_objService.SB_MyVal(objRecord.Fields("UnitPriCost27").Value)  '按库存计算价格
        cFeeTotalCost27 = G_objService.SB_MyVal(objRecord.Fields("FeeTotalCost27").Value)  '费用数
        cUnitPriCost28 = G_objService.SB_MyVal(objRecord.Fields("UnitPriCost28").Value)  '按库存计算价格
        cFeeTotalCost28 = G_objService.SB_MyVal(objRecord.Fields("FeeTotalCost28").Value)  '费用数
        cUnitPriCost29 = G_objService.SB_MyVal(objRecord.Fields("UnitPriCost29").Value)  '按库存计算价格
        cFeeTotalCost29 = G_objService.SB_MyVal(objRecord.Fields("FeeTotalCost29").Value)  '费用数
        cUnitPriCost30 = G_objService.SB_MyVal(objRecord.Fields("UnitPriCost30").Value)  '按库存计算价格
        cFeeTotalCost30 = G_objService.SB_MyVal(objRecord.Fields("FeeTotalCost30").Value)  '费用数
        ' Index 31 closes the cost-pair block, matching the 31 slots above, so both numbered
        ' blocks cover the same range of suffixes.
        cUnitPriCost31 = G_objService.SB_MyVal(objRecord.Fields("UnitPriCost31").Value)  '按库存计算价格
        cFeeTotalCost31 = G_objService.SB_MyVal(objRecord.Fields("FeeTotalCost31").Value)  '费用数
        ' WareHouseNo is the only column read with SB_MyTrim and not SB_MyVal, so it lands in a
        ' string field. It is read last, after every numeric column has loaded.
        strWareHouseNo = G_objService.SB_MyTrim(objRecord.Fields("WareHouseNo").Value)  '仓库库区
        ' The recordset is closed on the success path once every field has been copied. Field
        ' values are read into class fields first, so nothing later needs the open recordset.
        objRecord.Close()


        ' Exit Function keeps control from running on into ErrorHandle. Without it, a successful
        ' load would fall through, append error text and return False. The result stays the True
        ' set before the field reads.
        Exit Function

' Control reaches here only through On Error. The possible sources are the query call, a missing
' or unreadable column, or a failure inside SB_MyVal or SB_MyTrim.
ErrorHandle:
        ' The new error text is appended to strErrorMsg, not written over it, so messages from
        ' earlier failures on the same object build up until something else clears the field.
        strErrorMsg = strErrorMsg & ErrorToString()
        ' AndAlso short-circuits, so State is read only when objRecord is not Nothing. The
        ' recordset is closed only when it is actually open, which covers an error partway through
        ' the column reads but not one raised by the query call itself.
        If Not objRecord Is Nothing AndAlso objRecord.State = ADODB.ObjectStateEnum.adStateOpen Then objRecord.Close()
        ' The handler always ends in False, overriding the True set earlier, so a caller never
        ' treats a partly loaded object as a successful load. It must read strErrorMsg to find out
        ' what failed.
        Return False

    End Function


End Class
