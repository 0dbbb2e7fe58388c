' Resets and totals a storage-fee item record that holds 31 numbered slots, each with in, out and
' stock weights, a day count, a unit price and a fee total, plus a cost unit price and a cost fee
' total per slot. ClearData returns every field to a blank state. SetDefaultNew prepares a fresh
' record by calling ClearData. ChangeObjStatus moves a record's status forward from sysNew to
' sysExisting. CacuTotal rolls the 31 slots up into the record-level weight and fee totals, so it
' must run after the slots are filled for those totals to agree with them.
Imports CalvoBex

Partial Public Class WMSOPStkFeeMakeItem
    Inherits CalvoBex.SysBaseCargo



















    ''' <summary>
    ''' Puts the record back to its blank state, so a reused instance carries nothing from earlier
    ''' data. bCopy is optional and defaults to False. Its value does not change anything this body
    ''' assigns.
    ''' </summary>
    Public Sub ClearData(Optional bCopy As Boolean = False)

        ' The status starts as sysNull, not sysNew. ChangeObjStatus leaves sysNull untouched, so a
        ' cleared record stays sysNull until other code sets it.
        lObjStatus = SysConst.SysObjStatusConstants.sysNull
        ' Every identifier is reset to -1 rather than 0. Code that tests whether a key is set must
        ' compare against -1.
        lStkFeeMakeItemID = -1
        lStkFeeMakeID = -1
        lInItemID = -1
        lOrderFeeID = -1
        ' The record-level totals are zeroed here alongside the slots. CacuTotal rebuilds all of
        ' them except cPreStkWT, which it neither reads nor writes.
        cPreStkWT = 0
        cTotalInWT = 0
        cTotalOutWT = 0
        cTotalStkWT = 0
        cTotalFeeCost = 0
        cTotalFee = 0
        ' Each of slots 1 to 31 gets the same six resets: in weight, out weight, stock weight, day
        ' count, unit price and fee total. Adding a slot field means extending all 31 groups and
        ' the matching sum in CacuTotal.
        cInWT1 = 0
        cOutWT1 = 0
        cStkWT1 = 0
        lStkDay1 = 0
        cUnitPri1 = 0
        cFeeTotal1 = 0
        cInWT2 = 0
        cOutWT2 = 0
        cStkWT2 = 0
        lStkDay2 = 0
        cUnitPri2 = 0
        cFeeTotal2 = 0
        cInWT3 = 0
        cOutWT3 = 0
        cStkWT3 = 0
        lStkDay3 = 0
        cUnitPri3 = 0
        cFeeTotal3 = 0
        cInWT4 = 0
        cOutWT4 = 0
        cStkWT4 = 0
        lStkDay4 = 0
        cUnitPri4 = 0
        cFeeTotal4 = 0
        cInWT5 = 0
        cOutWT5 = 0
        cStkWT5 = 0
        lStkDay5 = 0
        cUnitPri5 = 0
        cFeeTotal5 = 0
        cInWT6 = 0
        cOutWT6 = 0
        cStkWT6 = 0
        lStkDay6 = 0
        cUnitPri6 = 0
        cFeeTotal6 = 0
        cInWT7 = 0
        cOutWT7 = 0
        cStkWT7 = 0
        lStkDay7 = 0
        cUnitPri7 = 0
        cFeeTotal7 = 0
        cInWT8 = 0
        cOutWT8 = 0
        cStkWT8 = 0
        lStkDay8 = 0
        cUnitPri8 = 0
        cFeeTotal8 = 0
        cInWT9 = 0
        cOutWT9 = 0
        cStkWT9 = 0
        lStkDay9 = 0
        cUnitPri9 = 0
        cFeeTotal9 = 0
        cInWT10 = 0
        cOutWT10 = 0
        cStkWT10 = 0
        lStkDay10 = 0
        cUnitPri10 = 0
        cFeeTotal10 = 0
        cInWT11 = 0
        cOutWT11 = 0
        cStkWT11 = 0
        lStkDay11 = 0
        cUnitPri11 = 0
        cFeeTotal11 = 0
        cInWT12 = 0
        cOutWT12 = 0
        cStkWT12 = 0
        lStkDay12 = 0
        cUnitPri12 = 0
        cFeeTotal12 = 0
        cInWT13 = 0
        cOutWT13 = 0
        cStkWT13 = 0
        lStkDay13 = 0
        cUnitPri13 = 0
        cFeeTotal13 = 0
        cInWT14 = 0
        cOutWT14 = 0
        cStkWT14 = 0
        lStkDay14 = 0
        cUnitPri14 = 0
        cFeeTotal14 = 0
        cInWT15 = 0
        cOutWT15 = 0
        cStkWT15 = 0
        lStkDay15 = 0
        cUnitPri15 = 0
        cFeeTotal15 = 0
        cInWT16 = 0
        cOutWT16 = 0
        cStkWT16 = 0
        lStkDay16 = 0
        cUnitPri16 = 0
        cFeeTotal16 = 0
        cInWT17 = 0
        cOutWT17 = 0
        cStkWT17 = 0
        lStkDay17 = 0
        cUnitPri17 = 0
        cFeeTotal17 = 0
        cInWT18 = 0
        cOutWT18 = 0
        cStkWT18 = 0
        lStkDay18 = 0
        cUnitPri18 = 0
        cFeeTotal18 = 0
        cInWT19 = 0
        cOutWT19 = 0
        cStkWT19 = 0
        lStkDay19 = 0
        cUnitPri19 = 0
        cFeeTotal19 = 0
        cInWT20 = 0
        cOutWT20 = 0
        cStkWT20 = 0
        lStkDay20 = 0
        cUnitPri20 = 0
        cFeeTotal20 = 0
        cInWT21 = 0
        cOutWT21 = 0
        cStkWT21 = 0
        lStkDay21 = 0
        cUnitPri21 = 0
        cFeeTotal21 = 0
        cInWT22 = 0
        cOutWT22 = 0
        cStkWT22 = 0
        lStkDay22 = 0
        cUnitPri22 = 0
        cFeeTotal22 = 0
        cInWT23 = 0
        cOutWT23 = 0
        cStkWT23 = 0
        lStkDay23 = 0
        cUnitPri23 = 0
        cFeeTotal23 = 0
        cInWT24 = 0
        cOutWT24 = 0
        cStkWT24 = 0
        lStkDay24 = 0
        cUnitPri24 = 0
        cFeeTotal24 = 0
        cInWT25 = 0
        cOutWT25 = 0
        cStkWT25 = 0
        lStkDay25 = 0
        cUnitPri25 = 0
        cFeeTotal25 = 0
        cInWT26 = 0
        cOutWT26 = 0
        cStkWT26 = 0
        lStkDay26 = 0
        cUnitPri26 = 0
        cFeeTotal26 = 0
        cInWT27 = 0
        cOutWT27 = 0
        cStkWT27 = 0
        lStkDay27 = 0
        cUnitPri27 = 0
        cFeeTotal27 = 0
        cInWT28 = 0
        cOutWT28 = 0
        cStkWT28 = 0
        lStkDay28 = 0
        cUnitPri28 = 0
        cFeeTotal28 = 0
        cInWT29 = 0
        cOutWT29 = 0
        cStkWT29 = 0
        lStkDay29 = 0
        cUnitPri29 = 0
        cFeeTotal29 = 0
        cInWT30 = 0
        cOutWT30 = 0
        cStkWT30 = 0
        lStkDay30 = 0
        cUnitPri30 = 0
        cFeeTotal30 = 0
        cInWT31 = 0
        cOutWT31 = 0
        cStkWT31 = 0
        lStkDay31 = 0
        cUnitPri31 = 0
        cFeeTotal31 = 0
        ' The cost-side pair for each slot is reset in a separate run after all 31 price groups. A
        ' new per-slot field must be cleared in both places.
        cUnitPriCost1 = 0
        cFeeTotalCost1 = 0
        cUnitPriCost2 = 0
        cFeeTotalCost2 = 0
        cUnitPriCost3 = 0
        cFeeTotalCost3 = 0
        cUnitPriCost4 = 0
        cFeeTotalCost4 = 0
        cUnitPriCost5 = 0
        cFeeTotalCost5 = 0
        cUnitPriCost6 = 0
        cFeeTotalCost6 = 0
        cUnitPriCost7 = 0
        cFeeTotalCost7 = 0
        cUnitPriCost8 = 0
        cFeeTotalCost8 = 0
        cUnitPriCost9 = 0
        cFeeTotalCost9 = 0
        cUnitPriCost10 = 0
        cFeeTotalCost10 = 0
        cUnitPriCost11 = 0
        cFeeTotalCost11 = 0
        cUnitPriCost12 = 0
        cFeeTotalCost12 = 0
        cUnitPriCost13 = 0
        cFeeTotalCost13 = 0
        cUnitPriCost14 = 0
        cFeeTotalCost14 = 0
        cUnitPriCost15 = 0
        cFeeTotalCost15 = 0
        cUnitPriCost16 = 0
        cFeeTotalCost16 = 0
        cUnitPriCost17 = 0
        cFeeTotalCost17 = 0
        cUnitPriCost18 = 0
        cFeeTotalCost18 = 0
        cUnitPriCost19 = 0
        cFeeTotalCost19 = 0
        cUnitPriCost20 = 0
        cFeeTotalCost20 = 0
        cUnitPriCost21 = 0
        cFeeTotalCost21 = 0
        cUnitPriCost22 = 0
        cFeeTotalCost22 = 0
        cUnitPriCost23 = 0
        cFeeTotalCost23 = 0
        cUnitPriCost24 = 0
        cFeeTotalCost24 = 0
        cUnitPriCost25 = 0
        cFeeTotalCost25 = 0
        cUnitPriCost26 = 0
        cFeeTotalCost26 = 0
        cUnitPriCost27 = 0
        cFeeTotalCost27 = 0
        cUnitPriCost28 = 0
        cFeeTotalCost28 = 0
        cUnitPriCost29 = 0
        cFeeTotalCost29 = 0
        cUnitPriCost30 = 0
        cFeeTotalCost30 = 0
        cUnitPriCost31 = 0
        cFeeTotalCost31 = 0
        ' The description is cleared. lPalletID then goes back to -1, like the other keys.
        strFeeItemDesc = ""
        lPalletID = -1

    End Sub

    ''' <summary>
    ''' Sets up a new record only by clearing it. The status therefore ends at sysNull, not sysNew.
    ''' </summary>
    Private Sub SetDefaultNew()

        ' Runs with bCopy left at its default of False.
        Call ClearData()

    End Sub

    ''' <summary>
    ''' Moves the status forward one step. Only sysNew changes, to sysExisting. sysNull, sysExisting
    ''' and sysRead fall through their empty cases unchanged, so calling this twice has the same
    ''' effect as calling it once.
    ''' </summary>
    Private Sub ChangeObjStatus()

        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.sysNull

            Case SysConst.SysObjStatusConstants.sysExisting

            Case SysConst.SysObjStatusConstants.sysNew

                ' This is the only transition the method makes. For example, a record loaded as
                ' sysRead stays sysRead after the call.
                lObjStatus = SysConst.SysObjStatusConstants.sysExisting

            Case SysConst.SysObjStatusConstants.sysRead

        End Select

    End Sub

    ''' <summary>
    ''' Each total is recomputed from scratch as a straight sum of slots 1 through 31, so it
    ''' overwrites any value already in the total. Slots left at 0 add nothing. For example, in
    ''' weights of 10 in slot 1 and 5 in slot 2, with the rest 0, give cTotalInWT = 15.
    ''' </summary>
    Private Sub CacuTotal()
        ' The three weight totals read the backing fields cInWTn, cOutWTn and cStkWTn directly.
        cTotalInWT = cInWT1 + cInWT2 + cInWT3 + cInWT4 + cInWT5 + cInWT6 + cInWT7 + cInWT8 + cInWT9 + cInWT10 + cInWT11 + cInWT12 + cInWT13 + cInWT14 + cInWT15 + cInWT16 + cInWT17 + cInWT18 + cInWT19 + cInWT20 + cInWT21 + cInWT22 + cInWT23 + cInWT24 + cInWT25 + cInWT26 + cInWT27 + cInWT28 + cInWT29 + cInWT30 + cInWT31
        cTotalOutWT = cOutWT1 + cOutWT2 + cOutWT3 + cOutWT4 + cOutWT5 + cOutWT6 + cOutWT7 + cOutWT8 + cOutWT9 + cOutWT10 + cOutWT11 + cOutWT12 + cOutWT13 + cOutWT14 + cOutWT15 + cOutWT16 + cOutWT17 + cOutWT18 + cOutWT19 + cOutWT20 + cOutWT21 + cOutWT22 + cOutWT23 + cOutWT24 + cOutWT25 + cOutWT26 + cOutWT27 + cOutWT28 + cOutWT29 + cOutWT30 + cOutWT31
        cTotalStkWT = cStkWT1 + cStkWT2 + cStkWT3 + cStkWT4 + cStkWT5 + cStkWT6 + cStkWT7 + cStkWT8 + cStkWT9 + cStkWT10 + cStkWT11 + cStkWT12 + cStkWT13 + cStkWT14 + cStkWT15 + cStkWT16 + cStkWT17 + cStkWT18 + cStkWT19 + cStkWT20 + cStkWT21 + cStkWT22 + cStkWT23 + cStkWT24 + cStkWT25 + cStkWT26 + cStkWT27 + cStkWT28 + cStkWT29 + cStkWT30 + cStkWT31
        ' Unlike the weight lines, the fee total reads the members FeeTotal1 to FeeTotal31 rather
        ' than the fields cFeeTotal1 to cFeeTotal31. Its result depends on what those members
        ' return.
        cTotalFee = FeeTotal1 + FeeTotal2 + FeeTotal3 + FeeTotal4 + FeeTotal5 + FeeTotal6 + FeeTotal7 + FeeTotal8 + FeeTotal9 + FeeTotal10 + FeeTotal11 + FeeTotal12 + FeeTotal13 + FeeTotal14 + FeeTotal15 + FeeTotal16 + FeeTotal17 + FeeTotal18 + FeeTotal19 + FeeTotal20 + FeeTotal21 + FeeTotal22 + FeeTotal23 + FeeTotal24 + FeeTotal25 + FeeTotal26 + FeeTotal27 + FeeTotal28 + FeeTotal29 + FeeTotal30 + FeeTotal31
        ' The cost total likewise sums the members FeeTotalCost1 to FeeTotalCost31, not the
        ' cFeeTotalCostn fields. It is kept separate from cTotalFee, so the charged and cost sides
        ' can be compared per record.
        cTotalFeeCost = FeeTotalCost1 + FeeTotalCost2 + FeeTotalCost3 + FeeTotalCost4 + FeeTotalCost5 + FeeTotalCost6 + FeeTotalCost7 + FeeTotalCost8 + FeeTotalCost9 + FeeTotalCost10 + FeeTotalCost11 + FeeTotalCost12 + FeeTotalCost13 + FeeTotalCost14 + FeeTotalCost15 + FeeTotalCost16 + FeeTotalCost17 + FeeTotalCost18 + FeeTotalCost19 + FeeTotalCost20 + FeeTotalCost21 + FeeTotalCost22 + FeeTotalCost23 + FeeTotalCost24 + FeeTotalCost25 + FeeTotalCost26 + FeeTotalCost27 + FeeTotalCost28 + FeeTotalCost29 + FeeTotalCost30 + FeeTotalCost31
    End Sub


End Class
