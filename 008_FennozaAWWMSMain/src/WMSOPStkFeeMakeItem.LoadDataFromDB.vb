' Reads one stored row of the WMSOPStkFeeMakeItem table, picked by its StkFeeMakeItemID, into the
' matching fields of the object. The one method runs a select through G_objService and returns
' False at once when no row matches. Otherwise it copies each column it names into a field: header
' keys and totals, then thirty-one numbered slots of in, out and stock weight with day count, unit
' price and fee total, then thirty-one unit-price-cost and fee-total-cost pairs, then a trimmed
' description and a pallet key. Numbers pass through SB_MyVal and the text through SB_MyTrim. Any
' runtime error goes to one handler, which records the message, closes the recordset and returns
' False.
Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysBaseImport
Imports Fennoza.AWSysScript
Imports Fennoza.AWTruckMain

Partial Public Class WMSOPStkFeeMakeItem
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Returns True only when a row with StkFeeMakeItemID equal to lKey was found and every read
    ''' below finished without a runtime error. False covers both a missing row and a failure. The
    ''' object's fields are the real output, so callers should read them only after a True result.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

        ' From here on, any runtime error jumps to ErrorHandler instead of reaching the caller.
        ' That includes an error from the query call, from a Fields lookup on a column the result
        ' lacks, or from a conversion inside SB_MyVal.
        On Error GoTo ErrorHandler

        ' Starting as Nothing matters to the handler. If DB_ExecSelectSQL itself raises, objData
        ' is never assigned, and the Nothing test there then skips the recordset calls.
        Dim objData As ADODB.Recordset = Nothing
        ' The key is joined into the SQL text, and because lKey is an Integer its text is a plain
        ' decimal number. For example, lKey = 42 gives "Select * From WMSOPStkFeeMakeItem Where
        ' StkFeeMakeItemID = 42", and lKey = -5 ends in "= -5". Select * returns all columns, and
        ' each name read below must be among them.
        objData = G_objService.DB_ExecSelectSQL("Select * From WMSOPStkFeeMakeItem Where StkFeeMakeItemID = " & lKey, False)
        ' EOF right after opening means the query matched no row. ADO places a non-empty recordset
        ' on its first record, so no move is needed before the reads below, and only that first
        ' record is read.
        If objData.EOF = True Then
            ' The recordset is closed here because this early exit never reaches the handler's
            ' close. This path also adds nothing to strErrorMsg, unlike the error path.
            objData.Close()
            LoadDataFromDB = False
            Exit Function
        End If

        ' The result is set to True before any field is copied. It stands only if the function
        ' reaches Exit Function, because the handler replaces it with False. Fields copied before
        ' an error keep their new values, so a False result after a partial read can leave the
        ' object holding a mix of this row and earlier values.
        LoadDataFromDB = True

        ' The ID is taken from the row rather than from lKey. Given the Where clause the two are
        ' equal, so the field ends up equal to lKey.
        lStkFeeMakeItemID = G_objService.SB_MyVal(objData.Fields("StkFeeMakeItemID").Value)
        ' Key columns go through SB_MyVal just like the weights and amounts, so Field.Value, which
        ' comes back as a plain Object, is converted before it is stored.
        lStkFeeMakeID = G_objService.SB_MyVal(objData.Fields("StkFeeMakeID").Value)
        lInItemID = G_objService.SB_MyVal(objData.Fields("InItemID").Value)
        lOrderFeeID = G_objService.SB_MyVal(objData.Fields("OrderFeeID").Value)
        ' Totals are copied as stored and not recomputed from the numbered slots. So any agreement
        ' between TotalFee and FeeTotal1 through FeeTotal31, or between TotalFeeCost and the
        ' FeeTotalCost columns, depends on whatever wrote the row.
        cPreStkWT = G_objService.SB_MyVal(objData.Fields("PreStkWT").Value)
        cTotalInWT = G_objService.SB_MyVal(objData.Fields("TotalInWT").Value)
        cTotalOutWT = G_objService.SB_MyVal(objData.Fields("TotalOutWT").Value)
        cTotalStkWT = G_objService.SB_MyVal(objData.Fields("TotalStkWT").Value)
        cTotalFeeCost = G_objService.SB_MyVal(objData.Fields("TotalFeeCost").Value)
        cTotalFee = G_objService.SB_MyVal(objData.Fields("TotalFee").Value)

        ' Slot 1 of thirty-one. Each slot block reads the same six columns (InWT, OutWT, StkWT,
        ' StkDay, UnitPri, FeeTotal), with the slot number appended to each name, into fields with
        ' the same base and number. Adding or renaming a column means changing both the table and
        ' the matching block; otherwise the Fields lookup raises and the whole load returns False.
        cInWT1 = G_objService.SB_MyVal(objData.Fields("InWT1").Value)
        cOutWT1 = G_objService.SB_MyVal(objData.Fields("OutWT1").Value)
        cStkWT1 = G_objService.SB_MyVal(objData.Fields("StkWT1").Value)
        ' Day counts use the same SB_MyVal conversion as the weights, so whatever that conversion
        ' yields for an empty column is what the field receives.
        lStkDay1 = G_objService.SB_MyVal(objData.Fields("StkDay1").Value)
        cUnitPri1 = G_objService.SB_MyVal(objData.Fields("UnitPri1").Value)
        cFeeTotal1 = G_objService.SB_MyVal(objData.Fields("FeeTotal1").Value)

        cInWT2 = G_objService.SB_MyVal(objData.Fields("InWT2").Value)
        cOutWT2 = G_objService.SB_MyVal(objData.Fields("OutWT2").Value)
        cStkWT2 = G_objService.SB_MyVal(objData.Fields("StkWT2").Value)
        lStkDay2 = G_objService.SB_MyVal(objData.Fields("StkDay2").Value)
        cUnitPri2 = G_objService.SB_MyVal(objData.Fields("UnitPri2").Value)
        cFeeTotal2 = G_objService.SB_MyVal(objData.Fields("FeeTotal2").Value)

        cInWT3 = G_objService.SB_MyVal(objData.Fields("InWT3").Value)
        cOutWT3 = G_objService.SB_MyVal(objData.Fields("OutWT3").Value)
        cStkWT3 = G_objService.SB_MyVal(objData.Fields("StkWT3").Value)
        lStkDay3 = G_objService.SB_MyVal(objData.Fields("StkDay3").Value)
        cUnitPri3 = G_objService.SB_MyVal(objData.Fields("UnitPri3").Value)
        cFeeTotal3 = G_objService.SB_MyVal(objData.Fields("FeeTotal3").Value)

        cInWT4 = G_objService.SB_MyVal(objData.Fields("InWT4").Value)
        cOutWT4 = G_objService.SB_MyVal(objData.Fields("OutWT4").Value)
        cStkWT4 = G_objService.SB_MyVal(objData.Fields("StkWT4").Value)
        lStkDay4 = G_objService.SB_MyVal(objData.Fields("StkDay4").Value)
        cUnitPri4 = G_objService.SB_MyVal(objData.Fields("UnitPri4").Value)
        cFeeTotal4 = G_objService.SB_MyVal(objData.Fields("FeeTotal4").Value)

        cInWT5 = G_objService.SB_MyVal(objData.Fields("InWT5").Value)
        cOutWT5 = G_objService.SB_MyVal(objData.Fields("OutWT5").Value)
        cStkWT5 = G_objService.SB_MyVal(objData.Fields("StkWT5").Value)
        lStkDay5 = G_objService.SB_MyVal(objData.Fields("StkDay5").Value)
        cUnitPri5 = G_objService.SB_MyVal(objData.Fields("UnitPri5").Value)
        cFeeTotal5 = G_objService.SB_MyVal(objData.Fields("FeeTotal5").Value)

        cInWT6 = G_objService.SB_MyVal(objData.Fields("InWT6").Value)
        cOutWT6 = G_objService.SB_MyVal(objData.Fields("OutWT6").Value)
        cStkWT6 = G_objService.SB_MyVal(objData.Fields("StkWT6").Value)
        lStkDay6 = G_objService.SB_MyVal(objData.Fields("StkDay6").Value)
        cUnitPri6 = G_objService.SB_MyVal(objData.Fields("UnitPri6").Value)
        cFeeTotal6 = G_objService.SB_MyVal(objData.Fields("FeeTotal6").Value)

        cInWT7 = G_objService.SB_MyVal(objData.Fields("InWT7").Value)
        cOutWT7 = G_objService.SB_MyVal(objData.Fields("OutWT7").Value)
        cStkWT7 = G_objService.SB_MyVal(objData.Fields("StkWT7").Value)
        lStkDay7 = G_objService.SB_MyVal(objData.Fields("StkDay7").Value)
        cUnitPri7 = G_objService.SB_MyVal(objData.Fields("UnitPri7").Value)
        cFeeTotal7 = G_objService.SB_MyVal(objData.Fields("FeeTotal7").Value)

        cInWT8 = G_objService.SB_MyVal(objData.Fields("InWT8").Value)
        cOutWT8 = G_objService.SB_MyVal(objData.Fields("OutWT8").Value)
        cStkWT8 = G_objService.SB_MyVal(objData.Fields("StkWT8").Value)
        lStkDay8 = G_objService.SB_MyVal(objData.Fields("StkDay8").Value)
        cUnitPri8 = G_objService.SB_MyVal(objData.Fields("UnitPri8").Value)
        cFeeTotal8 = G_objService.SB_MyVal(objData.Fields("FeeTotal8").Value)

        cInWT9 = G_objService.SB_MyVal(objData.Fields("InWT9").Value)
        cOutWT9 = G_objService.SB_MyVal(objData.Fields("OutWT9").Value)
        cStkWT9 = G_objService.SB_MyVal(objData.Fields("StkWT9").Value)
        lStkDay9 = G_objService.SB_MyVal(objData.Fields("StkDay9").Value)
        cUnitPri9 = G_objService.SB_MyVal(objData.Fields("UnitPri9").Value)
        cFeeTotal9 = G_objService.SB_MyVal(objData.Fields("FeeTotal9").Value)

        cInWT10 = G_objService.SB_MyVal(objData.Fields("InWT10").Value)
        cOutWT10 = G_objService.SB_MyVal(objData.Fields("OutWT10").Value)
        cStkWT10 = G_objService.SB_MyVal(objData.Fields("StkWT10").Value)
        lStkDay10 = G_objService.SB_MyVal(objData.Fields("StkDay10").Value)
        cUnitPri10 = G_objService.SB_MyVal(objData.Fields("UnitPri10").Value)
        cFeeTotal10 = G_objService.SB_MyVal(objData.Fields("FeeTotal10").Value)

        cInWT11 = G_objService.SB_MyVal(objData.Fields("InWT11").Value)
        cOutWT11 = G_objService.SB_MyVal(objData.Fields("OutWT11").Value)
        cStkWT11 = G_objService.SB_MyVal(objData.Fields("StkWT11").Value)
        lStkDay11 = G_objService.SB_MyVal(objData.Fields("StkDay11").Value)
        cUnitPri11 = G_objService.SB_MyVal(objData.Fields("UnitPri11").Value)
        cFeeTotal11 = G_objService.SB_MyVal(objData.Fields("FeeTotal11").Value)

        cInWT12 = G_objService.SB_MyVal(objData.Fields("InWT12").Value)
        cOutWT12 = G_objService.SB_MyVal(objData.Fields("OutWT12").Value)
        cStkWT12 = G_objService.SB_MyVal(objData.Fields("StkWT12").Value)
        lStkDay12 = G_objService.SB_MyVal(objData.Fields("StkDay12").Value)
        cUnitPri12 = G_objService.SB_MyVal(objData.Fields("UnitPri12").Value)
        cFeeTotal12 = G_objService.SB_MyVal(objData.Fields("FeeTotal12").Value)

        cInWT13 = G_objService.SB_MyVal(objData.Fields("InWT13").Value)
        cOutWT13 = G_objService.SB_MyVal(objData.Fields("OutWT13").Value)
        cStkWT13 = G_objService.SB_MyVal(objData.Fields("StkWT13").Value)
        lStkDay13 = G_objService.SB_MyVal(objData.Fields("StkDay13").Value)
        cUnitPri13 = G_objService.SB_MyVal(objData.Fields("UnitPri13").Value)
        cFeeTotal13 = G_objService.SB_MyVal(objData.Fields("FeeTotal13").Value)

        cInWT14 = G_objService.SB_MyVal(objData.Fields("InWT14").Value)
        cOutWT14 = G_objService.SB_MyVal(objData.Fields("OutWT14").Value)
        cStkWT14 = G_objService.SB_MyVal(objData.Fields("StkWT14").Value)
        lStkDay14 = G_objService.SB_MyVal(objData.Fields("StkDay14").Value)
        cUnitPri14 = G_objService.SB_MyVal(objData.Fields("UnitPri14").Value)
        cFeeTotal14 = G_objService.SB_MyVal(objData.Fields("FeeTotal14").Value)

        cInWT15 = G_objService.SB_MyVal(objData.Fields("InWT15").Value)
        cOutWT15 = G_objService.SB_MyVal(objData.Fields("OutWT15").Value)
        cStkWT15 = G_objService.SB_MyVal(objData.Fields("StkWT15").Value)
        lStkDay15 = G_objService.SB_MyVal(objData.Fields("StkDay15").Value)
        cUnitPri15 = G_objService.SB_MyVal(objData.Fields("UnitPri15").Value)
        cFeeTotal15 = G_objService.SB_MyVal(objData.Fields("FeeTotal15").Value)

        cInWT16 = G_objService.SB_MyVal(objData.Fields("InWT16").Value)
        cOutWT16 = G_objService.SB_MyVal(objData.Fields("OutWT16").Value)
        cStkWT16 = G_objService.SB_MyVal(objData.Fields("StkWT16").Value)
        lStkDay16 = G_objService.SB_MyVal(objData.Fields("StkDay16").Value)
        cUnitPri16 = G_objService.SB_MyVal(objData.Fields("UnitPri16").Value)
        cFeeTotal16 = G_objService.SB_MyVal(objData.Fields("FeeTotal16").Value)

        cInWT17 = G_objService.SB_MyVal(objData.Fields("InWT17").Value)
        cOutWT17 = G_objService.SB_MyVal(objData.Fields("OutWT17").Value)
        cStkWT17 = G_objService.SB_MyVal(objData.Fields("StkWT17").Value)
        ' Worked failure case: suppose the row lacked a StkDay17 column. When this lookup raised,
        ' slots 1 through 16 and the first three reads of slot 17 would already be stored. The
        ' later slots, cost pairs, description and pallet key would keep their previous values,
        ' and the method would return False.
        lStkDay17 = G_objService.SB_MyVal(objData.Fields("StkDay17").Value)
        cUnitPri17 = G_objService.SB_MyVal(objData.Fields("UnitPri17").Value)
        cFeeTotal17 = G_objService.SB_MyVal(objData.Fields("FeeTotal17").Value)

        cInWT18 = G_objService.SB_MyVal(objData.Fields("InWT18").Value)
        cOutWT18 = G_objService.SB_MyVal(objData.Fields("OutWT18").Value)
        cStkWT18 = G_objService.SB_MyVal(objData.Fields("StkWT18").Value)
        lStkDay18 = G_objService.SB_MyVal(objData.Fields("StkDay18").Value)
        cUnitPri18 = G_objService.SB_MyVal(objData.Fields("UnitPri18").Value)
        cFeeTotal18 = G_objService.SB_MyVal(objData.Fields("FeeTotal18").Value)

        cInWT19 = G_objService.SB_MyVal(objData.Fields("InWT19").Value)
        cOutWT19 = G_objService.SB_MyVal(objData.Fields("OutWT19").Value)
        cStkWT19 = G_objService.SB_MyVal(objData.Fields("StkWT19").Value)
        lStkDay19 = G_objService.SB_MyVal(objData.Fields("StkDay19").Value)
        cUnitPri19 = G_objService.SB_MyVal(objData.Fields("UnitPri19").Value)
        cFeeTotal19 = G_objService.SB_MyVal(objData.Fields("FeeTotal19").Value)

        cInWT20 = G_objService.SB_MyVal(objData.Fields("InWT20").Value)
        cOutWT20 = G_objService.SB_MyVal(objData.Fields("OutWT20").Value)
        cStkWT20 = G_objService.SB_MyVal(objData.Fields("StkWT20").Value)
        lStkDay20 = G_objService.SB_MyVal(objData.Fields("StkDay20").Value)
        cUnitPri20 = G_objService.SB_MyVal(objData.Fields("UnitPri20").Value)
        cFeeTotal20 = G_objService.SB_MyVal(objData.Fields("FeeTotal20").Value)

        cInWT21 = G_objService.SB_MyVal(objData.Fields("InWT21").Value)
        cOutWT21 = G_objService.SB_MyVal(objData.Fields("OutWT21").Value)
        cStkWT21 = G_objService.SB_MyVal(objData.Fields("StkWT21").Value)
        lStkDay21 = G_objService.SB_MyVal(objData.Fields("StkDay21").Value)
        cUnitPri21 = G_objService.SB_MyVal(objData.Fields("UnitPri21").Value)
        cFeeTotal21 = G_objService.SB_MyVal(objData.Fields("FeeTotal21").Value)

        cInWT22 = G_objService.SB_MyVal(objData.Fields("InWT22").Value)
        cOutWT22 = G_objService.SB_MyVal(objData.Fields("OutWT22").Value)
        cStkWT22 = G_objService.SB_MyVal(objData.Fields("StkWT22").Value)
        lStkDay22 = G_objService.SB_MyVal(objData.Fields("StkDay22").Value)
        cUnitPri22 = G_objService.SB_MyVal(objData.Fields("UnitPri22").Value)
        cFeeTotal22 = G_objService.SB_MyVal(objData.Fields("FeeTotal22").Value)

        cInWT23 = G_objService.SB_MyVal(objData.Fields("InWT23").Value)
        cOutWT23 = G_objService.SB_MyVal(objData.Fields("OutWT23").Value)
        cStkWT23 = G_objService.SB_MyVal(objData.Fields("StkWT23").Value)
        lStkDay23 = G_objService.SB_MyVal(objData.Fields("StkDay23").Value)
        cUnitPri23 = G_objService.SB_MyVal(objData.Fields("UnitPri23").Value)
        cFeeTotal23 = G_objService.SB_MyVal(objData.Fields("FeeTotal23").Value)

        cInWT24 = G_objService.SB_MyVal(objData.Fields("InWT24").Value)
        cOutWT24 = G_objService.SB_MyVal(objData.Fields("OutWT24").Value)
        cStkWT24 = G_objService.SB_MyVal(objData.Fields("StkWT24").Value)
        lStkDay24 = G_objService.SB_MyVal(objData.Fields("StkDay24").Value)
        cUnitPri24 = G_objService.SB_MyVal(objData.Fields("UnitPri24").Value)
        cFeeTotal24 = G_objService.SB_MyVal(objData.Fields("FeeTotal24").Value)

        cInWT25 = G_objService.SB_MyVal(objData.Fields("InWT25").Value)
        cOutWT25 = G_objService.SB_MyVal(objData.Fields("OutWT25").Value)
        cStkWT25 = G_objService.SB_MyVal(objData.Fields("StkWT25").Value)
        lStkDay25 = G_objService.SB_MyVal(objData.Fields("StkDay25").Value)
        cUnitPri25 = G_objService.SB_MyVal(objData.Fields("UnitPri25").Value)
        cFeeTotal25 = G_objService.SB_MyVal(objData.Fields("FeeTotal25").Value)

        cInWT26 = G_objService.SB_MyVal(objData.Fields("InWT26").Value)
        cOutWT26 = G_objService.SB_MyVal(objData.Fields("OutWT26").Value)
        cStkWT26 = G_objService.SB_MyVal(objData.Fields("StkWT26").Value)
        lStkDay26 = G_objService.SB_MyVal(objData.Fields("StkDay26").Value)
        cUnitPri26 = G_objService.SB_MyVal(objData.Fields("UnitPri26").Value)
        cFeeTotal26 = G_objService.SB_MyVal(objData.Fields("FeeTotal26").Value)

        cInWT27 = G_objService.SB_MyVal(objData.Fields("InWT27").Value)
        cOutWT27 = G_objService.SB_MyVal(objData.Fields("OutWT27").Value)
        cStkWT27 = G_objService.SB_MyVal(objData.Fields("StkWT27").Value)
        lStkDay27 = G_objService.SB_MyVal(objData.Fields("StkDay27").Value)
        cUnitPri27 = G_objService.SB_MyVal(objData.Fields("UnitPri27").Value)
        cFeeTotal27 = G_objService.SB_MyVal(objData.Fields("FeeTotal27").Value)

        cInWT28 = G_objService.SB_MyVal(objData.Fields("InWT28").Value)
        cOutWT28 = G_objService.SB_MyVal(objData.Fields("OutWT28").Value)
        cStkWT28 = G_objService.SB_MyVal(objData.Fields("StkWT28").Value)
        lStkDay28 = G_objService.SB_MyVal(objData.Fields("StkDay28").Value)
        cUnitPri28 = G_objService.SB_MyVal(objData.Fields("UnitPri28").Value)
        cFeeTotal28 = G_objService.SB_MyVal(objData.Fields("FeeTotal28").Value)

        cInWT29 = G_objService.SB_MyVal(objData.Fields("InWT29").Value)
        cOutWT29 = G_objService.SB_MyVal(objData.Fields("OutWT29").Value)
        cStkWT29 = G_objService.SB_MyVal(objData.Fields("StkWT29").Value)
        lStkDay29 = G_objService.SB_MyVal(objData.Fields("StkDay29").Value)
        cUnitPri29 = G_objService.SB_MyVal(objData.Fields("UnitPri29").Value)
        cFeeTotal29 = G_objService.SB_MyVal(objData.Fields("FeeTotal29").Value)

        cInWT30 = G_objService.SB_MyVal(objData.Fields("InWT30").Value)
        cOutWT30 = G_objService.SB_MyVal(objData.Fields("OutWT30").Value)
        cStkWT30 = G_objService.SB_MyVal(objData.Fields("StkWT30").Value)
        lStkDay30 = G_objService.SB_MyVal(objData.Fields("StkDay30").Value)
        cUnitPri30 = G_objService.SB_MyVal(objData.Fields("UnitPri30").Value)
        cFeeTotal30 = G_objService.SB_MyVal(objData.Fields("FeeTotal30").Value)

        ' Slot 31 is the last one. There is no loop, so the number of slots is fixed by these
        ' written-out blocks and by the table's columns.
        cInWT31 = G_objService.SB_MyVal(objData.Fields("InWT31").Value)
        cOutWT31 = G_objService.SB_MyVal(objData.Fields("OutWT31").Value)
        cStkWT31 = G_objService.SB_MyVal(objData.Fields("StkWT31").Value)
        lStkDay31 = G_objService.SB_MyVal(objData.Fields("StkDay31").Value)
        cUnitPri31 = G_objService.SB_MyVal(objData.Fields("UnitPri31").Value)
        cFeeTotal31 = G_objService.SB_MyVal(objData.Fields("FeeTotal31").Value)

        ' Cost values are read in a separate pass after all thirty-one slots, as
        ' UnitPriCost/FeeTotalCost pairs in slot order. Each line writes its own field, so this
        ' order does not change a successful result. It does decide which fields are already
        ' updated when an error stops the load.
        cUnitPriCost1 = G_objService.SB_MyVal(objData.Fields("UnitPriCost1").Value)
        cFeeTotalCost1 = G_objService.SB_MyVal(objData.Fields("FeeTotalCost1").Value)
        cUnitPriCost2 = G_objService.SB_MyVal(objData.Fields("UnitPriCost2").Value)
        cFeeTotalCost2 = G_objService.SB_MyVal(objData.Fields("FeeTotalCost2").Value)
        cUnitPriCost3 = G_objService.SB_MyVal(objData.Fields("UnitPriCost3").Value)
        cFeeTotalCost3 = G_objService.SB_MyVal(objData.Fields("FeeTotalCost3").Value)
        cUnitPriCost4 = G_objService.SB_MyVal(objData.Fields("UnitPriCost4").Value)
        cFeeTotalCost4 = G_objService.SB_MyVal(objData.Fields("FeeTotalCost4").Value)
        cUnitPriCost5 = G_objService.SB_MyVal(objData.Fields("UnitPriCost5").Value)
        cFeeTotalCost5 = G_objService.SB_MyVal(objData.Fields("FeeTotalCost5").Value)
        cUnitPriCost6 = G_objService.SB_MyVal(objData.Fields("UnitPriCost6").Value)
        cFeeTotalCost6 = G_objService.SB_MyVal(objData.Fields("FeeTotalCost6").Value)
        cUnitPriCost7 = G_objService.SB_MyVal(objData.Fields("UnitPriCost7").Value)
        cFeeTotalCost7 = G_objService.SB_MyVal(objData.Fields("FeeTotalCost7").Value)
        cUnitPriCost8 = G_objService.SB_MyVal(objData.Fields("UnitPriCost8").Value)
        cFeeTotalCost8 = G_objService.SB_MyVal(objData.Fields("FeeTotalCost8").Value)
        cUnitPriCost9 = G_objService.SB_MyVal(objData.Fields("UnitPriCost9").Value)
        cFeeTotalCost9 = G_objService.SB_MyVal(objData.Fields("FeeTotalCost9").Value)
        cUnitPriCost10 = G_objService.SB_MyVal(objData.Fields("UnitPriCost10").Value)
        cFeeTotalCost10 = G_objService.SB_MyVal(objData.Fields("FeeTotalCost10").Value)
        cUnitPriCost11 = G_objService.SB_MyVal(objData.Fields("UnitPriCost11").Value)
        cFeeTotalCost11 = G_objService.SB_MyVal(objData.Fields("FeeTotalCost11").Value)
        cUnitPriCost12 = G_objService.SB_MyVal(objData.Fields("UnitPriCost12").Value)
        cFeeTotalCost12 = G_objService.SB_MyVal(objData.Fields("FeeTotalCost12").Value)
        cUnitPriCost13 = G_objService.SB_MyVal(objData.Fields("UnitPriCost13").Value)
        cFeeTotalCost13 = G_objService.SB_MyVal(objData.Fields("FeeTotalCost13").Value)
        cUnitPriCost14 = G_objService.SB_MyVal(objData.Fields("UnitPriCost14").Value)
        cFeeTotalCost14 = G_objService.SB_MyVal(objData.Fields("FeeTotalCost14").Value)
        cUnitPriCost15 = G_objService.SB_MyVal(objData.Fields("UnitPriCost15").Value)
        cFeeTotalCost15 = G_objService.SB_MyVal(objData.Fields("FeeTotalCost15").Value)
        cUnitPriCost16 = G_objService.SB_MyVal(objData.Fields("UnitPriCost16").Value)
        cFeeTotalCost16 = G_objService.SB_MyVal(objData.Fields("FeeTotalCost16").Value)
        cUnitPriCost17 = G_objService.SB_MyVal(objData.Fields("UnitPriCost17").Value)
        cFeeTotalCost17 = G_objService.SB_MyVal(objData.Fields("FeeTotalCost17").Value)
        cUnitPriCost18 = G_objService.SB_MyVal(objData.Fields("UnitPriCost18").Value)
        cFeeTotalCost18 = G_objService.SB_MyVal(objData.Fields("FeeTotalCost18").Value)
        cUnitPriCost19 = G_objService.SB_MyVal(objData.Fields("UnitPriCost19").Value)
        cFeeTotalCost19 = G_objService.SB_MyVal(objData.Fields("FeeTotalCost19").Value)
        cUnitPriCost20 = G_objService.SB_MyVal(objData.Fields("UnitPriCost20").Value)
        cFeeTotalCost20 = G_objService.SB_MyVal(objData.Fields("FeeTotalCost20").Value)
        cUnitPriCost21 = G_objService.SB_MyVal(objData.Fields("UnitPriCost21").Value)
        cFeeTotalCost21 = G_objService.SB_MyVal(objData.Fields("FeeTotalCost21").Value)
        cUnitPriCost22 = G_objService.SB_MyVal(objData.Fields("UnitPriCost22").Value)
        cFeeTotalCost22 = G_objService.SB_MyVal(objData.Fields("FeeTotalCost22").Value)
        cUnitPriCost23 = G_objService.SB_MyVal(objData.Fields("UnitPriCost23").Value)
        cFeeTotalCost23 = G_objService.SB_MyVal(objData.Fields("FeeTotalCost23").Value)
        cUnitPriCost24 = G_objService.SB_MyVal(objData.Fields("UnitPriCost24").Value)
        cFeeTotalCost24 = G_objService.SB_MyVal(objData.Fields("FeeTotalCost24").Value)
        cUnitPriCost25 = G_objService.SB_MyVal(objData.Fields("UnitPriCost25").Value)
        cFeeTotalCost25 = G_objService.SB_MyVal(objData.Fields("FeeTotalCost25").Value)
        cUnitPriCost26 = G_objService.SB_MyVal(objData.Fields("UnitPriCost26").Value)
        cFeeTotalCost26 = G_objService.SB_MyVal(objData.Fields("FeeTotalCost26").Value)
        cUnitPriCost27 = G_objService.SB_MyVal(objData.Fields("UnitPriCost27").Value)
        cFeeTotalCost27 = G_objService.SB_MyVal(objData.Fields("FeeTotalCost27").Value)
        cUnitPriCost28 = G_objService.SB_MyVal(objData.Fields("UnitPriCost28").Value)
        cFeeTotalCost28 = G_objService.SB_MyVal(objData.Fields("FeeTotalCost28").Value)
        cUnitPriCost29 = G_objService.SB_MyVal(objData.Fields("UnitPriCost29").Value)
        cFeeTotalCost29 = G_objService.SB_MyVal(objData.Fields("FeeTotalCost29").Value)
        cUnitPriCost30 = G_objService.SB_MyVal(objData.Fields("UnitPriCost30").Value)
        cFeeTotalCost30 = G_objService.SB_MyVal(objData.Fields("FeeTotalCost30").Value)
        cUnitPriCost31 = G_objService.SB_MyVal(objData.Fields("UnitPriCost31").Value)
        cFeeTotalCost31 = G_objService.SB_MyVal(objData.Fields("FeeTotalCost31").Value)

        ' The description is the only text column read here, which is why it goes through
        ' SB_MyTrim instead of SB_MyVal.
        strFeeItemDesc = G_objService.SB_MyTrim(objData.Fields("FeeItemDesc").Value)
        ' This is the last field updated, so an error on any earlier read leaves it at its
        ' previous value.
        lPalletID = G_objService.SB_MyVal(objData.Fields("PalletID").Value)
        ' This is the success-path close. The EOF branch and the handler each close the recordset
        ' on their own paths.
        objData.Close()

        ' Without this exit, control would fall through into ErrorHandler, which would replace the
        ' True result with False.
        Exit Function
' Reached only by an error jump from the body, because every normal path leaves earlier through
' Exit Function.
ErrorHandler:
        ' ErrorToString() returns the message of the error that caused the jump. Because the
        ' message is appended rather than assigned, messages from several failed calls pile up in
        ' strErrorMsg until something else clears it.
        strErrorMsg = strErrorMsg & ErrorToString()
        ' AndAlso short-circuits, so State is read only when objData exists. The State check
        ' closes the recordset only while it is still open, since Close on an already closed ADO
        ' recordset raises an error of its own.
        If Not objData Is Nothing AndAlso objData.State = ADODB.ObjectStateEnum.adStateOpen Then objData.Close()
        ' Return False also ends the error handling, so the caller never sees the error itself. It
        ' sees only the False result and the longer strErrorMsg.
        Return False

    End Function


End Class
