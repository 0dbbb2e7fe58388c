' Converts a pick list (the WMSOutPreMain record and its WMSOutPreItem and WMSOutPreItemDtl rows)
' into outbound WMSOutItem rows and then brings the stock counters into line. The readiness check
' reports its failure through the class field strErrorMsg. Item creation also draws on the class
' fields lOrderBillID and lHBillID. The post-processing step reads the WMSOutItem rows of the new
' out main, so it finds nothing to recalculate until those rows have been inserted. Each step
' builds SQL by concatenating integer IDs and sends several statements joined by ";" as one batch
' through G_objService. SubMakeB2CDelete detaches B2C express records from a pick list and sets
' them back to a configured status.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports CalvoBex
Imports Fennoza.AWSysScript

Partial Public Class WMSOutPreMain
    Inherits SysBaseCargo

    ''' <summary>
    ''' Returns True only when every check passes; on the first failure it sets strErrorMsg and
    ''' returns False at once, so later checks never run. The checks run in this order: all
    ''' flat-storage allocation gone, every item fully allocated, enough stock behind every
    ''' allocation, and serial barcodes matching.
    ''' </summary>
    Private Function SubCheckReadyOutMain(ByVal lMyOutPreMainID As Integer) As Boolean
        Dim myPreItem As New WMSOutPreItem
        Dim rsCheck As ADODB.Recordset
        Dim strSQL As String
        myPreItem.SetService(G_objService)

        ' Detail rows with PreItemType=1 must sum to zero for the whole pick list; any remaining
        ' quantity on them blocks the outbound.
        strSQL = "Select SUM(PreItemDtlQty) AS UnScanPlaneQty from WMSOutPreItemDtl,WMSOutPreItem where WMSOutPreItemDtl.OutPreItemID=WMSOutPreItem.OutPreItemID And WMSOutPreItemDtl.PreItemType=1 and (WMSOutPreItem.OutPreMainID=" & lMyOutPreMainID & ")"
        rsCheck = G_objService.DB_ExecSelectSQL(strSQL, False)
        If rsCheck.EOF = False Then
            If G_objService.SB_MyVal(rsCheck("UnScanPlaneQty").Value) <> 0 Then
                strErrorMsg = "平面库配货未完成，不可出库!"
                Return False
            End If
        End If

        ' AllocQty sums only the non-type-1 detail rows of each item. An item with OutPreItemQty
        ' 10 and AllocQty 8 fails, and so does any item with a quantity of zero or less.
        strSQL = "Select OutPreItemID,OutPreItemQty,(Select SUM(PreItemDtlQty) AS AllocateQty From WMSOutPreItemDtl Where PreItemType<>1 And OutPreItemID=WMSOutPreItem.OutPreItemID) AS AllocQty From WMSOutPreItem Where (OutPreMainID=" & lMyOutPreMainID & ")"
        rsCheck = G_objService.DB_ExecSelectSQL(strSQL, False)
        If rsCheck.EOF = False Then
            Do While rsCheck.EOF = False
                If G_objService.SB_MyVal(rsCheck("OutPreItemQty").Value) <= 0 Then
                    strErrorMsg = "出库件数不能为零，不可出库!"
                    Return False
                End If

                If G_objService.SB_MyVal(rsCheck("OutPreItemQty").Value) <> G_objService.SB_MyVal(rsCheck("AllocQty").Value) Then
                    strErrorMsg = "配货未完成，不可出库!"
                    Return False
                End If
                rsCheck.MoveNext()
            Loop
        Else
            ' A pick list with no WMSOutPreItem rows at all cannot become an outbound.
            strErrorMsg = "没有货物明细，不能出库!"
            Return False
        End If

        ' Each non-type-1 detail row is joined to the pallet detail it was allocated from and to
        ' that pallet detail's inbound item, so stock can be checked at both levels in one pass.
        strSQL = "Select OutPreItemDtlID,WMSInItem.InItemID,PrePalletDtlID,PreItemDtlQty,"
        strSQL = strSQL & "WMSInItem.InItemQty, WMSInItem.InItemOutQty,WMSInItem.InItemBarCodeQty,"

        strSQL = strSQL & "WMSPalletDtl.PalletInCount, WMSPalletDtl.OutPcsQty,"
        strSQL = strSQL & "(Select SUM(DtlBarCodeQty) From WMSOutPreItemDtlBC Where OutPreItemDtlID=WMSOutPreItemDtl.OutPreItemDtlID) As AllocBarCodeQty"

        strSQL = strSQL & " From WMSOutPreItemDtl,WMSOutPreItem,WMSPalletDtl,WMSInItem"
        strSQL = strSQL & " Where WMSOutPreItemDtl.OutPreItemID=WMSOutPreItem.OutPreItemID"
        strSQL = strSQL & " And WMSOutPreItemDtl.PrePalletDtlID=WMSPalletDtl.PalletDtlID"
        strSQL = strSQL & " And WMSPalletDtl.InItemID =WMSInItem.InItemID And PreItemType<>1"
        strSQL = strSQL & " And (WMSOutPreItem.OutPreMainID=" & lMyOutPreMainID & ") Order By WMSInItem.InItemID,PrePalletDtlID"

        rsCheck = G_objService.DB_ExecSelectSQL(strSQL, False)

        Do While rsCheck.EOF = False

            ' Available pallet stock is PalletInCount minus OutPcsQty. For example, 20 in and 15
            ' already out leaves 5, so an allocation of 6 fails and the message reports StkQty=5.
            If G_objService.SB_MyVal(rsCheck("PalletInCount").Value - rsCheck("OutPcsQty").Value) < G_objService.SB_MyVal(rsCheck("PreItemDtlQty").Value) Then
                strErrorMsg = "PalletDtl库存件数错误，PalletDtlID=" & G_objService.SB_MyVal(rsCheck("PrePalletDtlID").Value) & " PreQty=" & G_objService.SB_MyVal(rsCheck("PreItemDtlQty").Value) & " StkQty=" & G_objService.SB_MyVal(rsCheck("PalletInCount").Value) - G_objService.SB_MyVal(rsCheck("OutPcsQty").Value)
                Return False
            End If

            ' The same test is made against the inbound item: InItemQty minus InItemOutQty must
            ' cover this detail's quantity.
            If G_objService.SB_MyVal(rsCheck("InItemQty").Value - rsCheck("InItemOutQty").Value) < G_objService.SB_MyVal(rsCheck("PreItemDtlQty").Value) Then
                strErrorMsg = "InItem库存件数错误，InItemID=" & G_objService.SB_MyVal(rsCheck("InItemID").Value) & " PreQty=" & G_objService.SB_MyVal(rsCheck("PreItemDtlQty").Value) & " StkQty=" & G_objService.SB_MyVal(rsCheck("InItemQty").Value) - G_objService.SB_MyVal(rsCheck("InItemOutQty").Value)
                Return False
            End If

            ' Only inbound items with a positive InItemBarCodeQty need barcodes. For those, the
            ' barcode quantities summed from WMSOutPreItemDtlBC must equal the detail quantity
            ' exactly.
            If G_objService.SB_MyVal(rsCheck("InItemBarCodeQty").Value) > 0 Then
                If G_objService.SB_MyVal(rsCheck("PreItemDtlQty").Value) <> G_objService.SB_MyVal(rsCheck("AllocBarCodeQty").Value) Then
                    strErrorMsg = "出库数量和序列号条码数量不一致!(配货Qty=" & G_objService.SB_MyVal(rsCheck("PreItemDtlQty").Value) & " 条码Qty=" & G_objService.SB_MyVal(rsCheck("AllocBarCodeQty").Value) & " OutPreItemDtlID=" & G_objService.SB_MyVal(rsCheck("OutPreItemDtlID").Value) & ")"
                    Return False
                End If
            End If
            rsCheck.MoveNext()
        Loop
        ' Reached only after every row of all three queries has passed.
        Return True
    End Function

    ''' <summary>
    ''' Builds one WMSOutItem insert per pick detail row with a positive quantity and runs them all
    ''' as a single batch. It returns True when there are no such rows; otherwise it returns the
    ''' batch result.
    ''' </summary>
    Private Function SubMakeOutPreItemToOutItem(ByVal lMyOutPreMainID As Integer, ByVal lMyOutMainID As Integer) As Boolean

        ' Sets the default result, which is what the function returns when the loop adds no SQL
        ' and the execute branch is skipped.
        SubMakeOutPreItemToOutItem = True

        Dim strCommSQL As String = ""
        Dim rsPreDtl As Recordset
        Dim strSQL As String

        Dim myOutItem As New WMSOutItem
        myOutItem.SetService(G_objService)

        ' Select * over the detail/item join means each row carries both the detail fields
        ' (quantity, pallet detail, inbound item) and the item-level descriptive fields copied
        ' below.
        strSQL = "Select * From WMSOutPreItemDtl,WMSOutPreItem Where WMSOutPreItemDtl.OutPreItemID=WMSOutPreItem.OutPreItemID and WMSOutPreItemDtl.PreItemDtlQty>0 and (WMSOutPreItem.OutPreMainID=" & lMyOutPreMainID & ") Order By WMSOutPreItemDtl.InItemID"
        rsPreDtl = New Recordset
        G_objService.DB_GetRecordSet(rsPreDtl, strSQL, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly, -1)

        Do While Not rsPreDtl.EOF
            Dim lInItemID As Integer = G_objService.SB_MyVal(rsPreDtl("InItemID").Value)
            Dim lOutPreItemID As Integer = G_objService.SB_MyVal(rsPreDtl("OutPreItemID").Value)

            ' The one WMSOutItem object is reused for every row, so it is cleared first to keep
            ' values from the previous row out of this insert.
            myOutItem.ClearData(False)
            myOutItem.OutMainID = lMyOutMainID
            myOutItem.OutPreItemID = G_objService.SB_MyVal(rsPreDtl("OutPreItemID").Value)
            myOutItem.OutPreItemDtlID = G_objService.SB_MyVal(rsPreDtl("OutPreItemDtlID").Value)
            myOutItem.PalletDtlID = G_objService.SB_MyVal(rsPreDtl("PrePalletDtlID").Value)
            myOutItem.InItemID = lInItemID
            ' lOrderBillID and lHBillID are class fields, so every out item in this batch receives
            ' the same values.
            myOutItem.OrderBillID = lOrderBillID
            myOutItem.HBillID = lHBillID
            myOutItem.OutItemType = G_objService.SB_MyVal(rsPreDtl("OutPreItemTye").Value)

            myOutItem.OutItemQty = G_objService.SB_MyVal(rsPreDtl("PreItemDtlQty").Value)
            ' The package count comes from SubCvtPcsToPkg, using the piece quantity, the
            ' per-package quantity and the inbound item.
            myOutItem.OutPackageQty = SubCvtPcsToPkg(G_objService, myOutItem.OutItemQty, G_objService.SB_MyVal(rsPreDtl("OutPreQtyPerPackage").Value), lInItemID)

            myOutItem.OutQtyPerPackage = G_objService.SB_MyVal(rsPreDtl("OutPreQtyPerPackage").Value)
            myOutItem.OutItemPri = G_objService.SB_MyVal(rsPreDtl("OutPreItemPri").Value)

            ' Amount is quantity times unit price; for example, 12 pieces at 3.5 gives 42.
            myOutItem.OutItemAmount = myOutItem.OutItemQty * myOutItem.OutItemPri

            myOutItem.OutItemCargoNo = G_objService.SB_MyTrim(rsPreDtl("OutPreItemCargoNo").Value)
            myOutItem.OutItemStyleNo = G_objService.SB_MyTrim(rsPreDtl("OutPreItemStyleNo").Value)
            myOutItem.OutItemCodeNo = G_objService.SB_MyTrim(rsPreDtl("OutPreItemCodeNo").Value)
            myOutItem.OutItemMatch1No = G_objService.SB_MyTrim(rsPreDtl("OutPreItemMatch1No").Value)
            myOutItem.OutItemMatch2No = G_objService.SB_MyTrim(rsPreDtl("OutPreItemMatch2No").Value)
            myOutItem.OutItemMatch3No = G_objService.SB_MyTrim(rsPreDtl("OutPreItemMatch3No").Value)
            myOutItem.OutItemMatch4No = G_objService.SB_MyTrim(rsPreDtl("OutPreItemMatch4No").Value)
            myOutItem.OutItemMatch5No = G_objService.SB_MyTrim(rsPreDtl("OutPreItemMatch5No").Value)
            myOutItem.OutItemMatch6No = G_objService.SB_MyTrim(rsPreDtl("OutPreItemMatch6No").Value)
            myOutItem.OutItemMatch7No = G_objService.SB_MyTrim(rsPreDtl("OutPreItemMatch7No").Value)

            myOutItem.OutItemMatch1Type = G_objService.SB_MyVal(rsPreDtl("OutPreItemMatch1Type").Value)
            myOutItem.OutItemMatch2Type = G_objService.SB_MyVal(rsPreDtl("OutPreItemMatch2Type").Value)

            myOutItem.OutItemColor = G_objService.SB_MyTrim(rsPreDtl("OutPreItemColor").Value)
            myOutItem.OutItemCode = G_objService.SB_MyTrim(rsPreDtl("OutPreItemCode").Value)
            myOutItem.OutItemHSCode = G_objService.SB_MyTrim(rsPreDtl("OutPreItemHSCode").Value)
            myOutItem.OutItemDesc = G_objService.SB_MyTrim(rsPreDtl("OutPreItemDesc").Value)
            myOutItem.PackageName = G_objService.SB_MyTrim(rsPreDtl("PackageName").Value)

            myOutItem.OutItemLength = G_objService.SB_MyVal(rsPreDtl("OutPreItemLength").Value)
            myOutItem.OutItemWidth = G_objService.SB_MyVal(rsPreDtl("OutPreItemWidth").Value)
            myOutItem.OutItemHeight = G_objService.SB_MyVal(rsPreDtl("OutPreItemHeight").Value)
            myOutItem.OutItemWeight = G_objService.SB_MyVal(rsPreDtl("OutPreItemWeight").Value)
            myOutItem.OutItemVolumn = G_objService.SB_MyVal(rsPreDtl("OutPreItemVolumn").Value)
            myOutItem.OutItemNetWt = G_objService.SB_MyVal(rsPreDtl("OutPreItemNetWt").Value)

            ' Totals scale the per-piece weight, volume and net weight by quantity; for example,
            ' 12 pieces at weight 2 gives OutItemTolWt 24.
            myOutItem.OutItemTolWt = myOutItem.OutItemQty * myOutItem.OutItemWeight
            myOutItem.OutItemTolVol = myOutItem.OutItemQty * myOutItem.OutItemVolumn
            myOutItem.OutItemTolNetWt = myOutItem.OutItemQty * myOutItem.OutItemNetWt

            myOutItem.OutItemNote = G_objService.SB_MyTrim(rsPreDtl("OutPreItemNote").Value)

            ' Inserts are only collected here. Nothing is written until the whole recordset has
            ' been read.
            strCommSQL = strCommSQL & myOutItem.GetInsertSQL & ";"

            rsPreDtl.MoveNext()
        Loop
        rsPreDtl.Close()
        ' When the batch is empty, no database call is made.
        If strCommSQL.Length > 0 Then
            Return G_objService.DB_ExecUpdateSQL(strCommSQL, False)
        End If
    End Function

    ''' <summary>
    ''' Links the pick list to the new out main, updates the pick list and pallet flags, and then
    ''' recomputes stored counters for every pallet detail, pallet, inbound item and inbound main
    ''' touched by the out main's items. Each counter is recomputed as a full SUM rather than an
    ''' increment, so running it again gives the same totals. It finishes by passing the affected
    ''' location numbers to MTLocation.MakeLocationRelease.
    ''' </summary>
    Public Sub SubCacuAftMakeOutMain(ByVal lMyOutPreMainID As Integer, ByVal lMyOutMainID As Integer)
        Dim rsCacu As ADODB.Recordset
        Dim strSQL As String
        Dim strCommSQL As String
        ' This first batch moves the pick items and the service fees onto the out main, sets the
        ' pick list status to 10 and sets PltFreezeFlag to 11 on every pallet holding an allocated
        ' detail (PrePalletDtlID>0).
        strCommSQL = "Update WMSOutPreItem Set OutMainID=" & lMyOutMainID & " Where OutPreMainID=" & lMyOutPreMainID & ";"
        strCommSQL = strCommSQL & "Update SvcOrderFee Set OutMainID=" & lMyOutMainID & " Where OutPreMainID=" & lMyOutPreMainID & ";"
        strCommSQL = strCommSQL & " Update WMSOutPreMain Set OutPreMainStatus=10 Where OutPreMainID=" & lMyOutPreMainID & ";"

        strCommSQL = strCommSQL & "Update WMSPallet Set ChangeDate=GetDate(),PltFreezeFlag=" & 11
        strCommSQL = strCommSQL & " Where PalletID In (Select PalletID From WMSOutPreItemDtl,WMSPalletDtl,WMSOutPreItem Where WMSOutPreItemDtl.PrePalletDtlID=WMSPalletDtl.PalletDtlID And WMSOutPreItemDtl.OutPreItemID=WMSOutPreItem.OutPreItemID And WMSOutPreItemDtl.PrePalletDtlID>0 And WMSOutPreItem.OutPreMainID=" & lMyOutPreMainID & ")"

        G_objService.DB_ExecUpdateSQL(strCommSQL, False)

        ' Group By yields one row per distinct pallet detail, location, inbound main, pallet and
        ' inbound item combination among the out main's items. The arrays below are built from
        ' these rows.
        strSQL = "Select WMSOutItem.PalletDtlID,WMSPallet.LocationNo,WMSInItem.InMainID,WMSPallet.PalletID,WMSInItem.InItemID From WMSOutItem,WMSPalletDtl,WMSPallet,WMSInItem"
        strSQL = strSQL & " Where WMSOutItem.PalletDtlID=WMSPalletDtl.PalletDtlID And WMSPalletDtl.PalletID=WMSPallet.PalletID"
        strSQL = strSQL & " And WMSPalletDtl.InItemID=WMSInItem.InItemID"
        strSQL = strSQL & " And (WMSOutItem.OutMainID=" & lMyOutMainID & ")"
        strSQL = strSQL & " Group By WMSOutItem.PalletDtlID,WMSPallet.LocationNo,WMSInItem.InMainID,WMSPallet.PalletID,WMSInItem.InItemID "


        rsCacu = New Recordset
        G_objService.DB_GetRecordSet(rsCacu, strSQL, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly, -1)

        ' When the out main has no items, no recount or location release takes place; only the
        ' first batch has run.
        If rsCacu.EOF = False Then
            Dim intRows As Integer
            Dim lPalletDtlIDs() As Integer

            Dim lInItemIDs() As Integer
            Dim lInMainIDs() As Integer

            Dim lLocationNos() As String

            Dim lPalletIDs() As Integer

            Dim i As Integer
            Dim myStkLocation As MTLocation
            Dim myOutMain As WMSOutMain
            Dim strComSQL As String
            Dim strUpdate As String
            intRows = 0
            strComSQL = ""
            strUpdate = ""

            myOutMain = New WMSOutMain
            myOutMain.SetService(G_objService)
            ' The batch begins with whatever SQL WMSOutMain.CheckTotalSQL returns for the out
            ' main.
            strComSQL = myOutMain.CheckTotalSQL(lMyOutMainID) & ";"

            ' Moves the cursor back to the first row so that each column extraction starts from
            ' the top of the same recordset.
            rsCacu.MoveFirst()

            lPalletDtlIDs = SubMakeSingleArrayInt(rsCacu, "PalletDtlID")

            ' SubMakeItemDtlOut receives the pallet detail IDs before the recount SQL is executed.
            SubMakeItemDtlOut(lPalletDtlIDs)

            For i = 0 To lPalletDtlIDs.Length - 1
                If G_objService.SB_MyVal(lPalletDtlIDs(i)) > 0 Then
                    ' Recounts from all rows rather than only this out main. AllocateQty is the
                    ' sum over every pick detail allocated to this pallet detail, and OutPcsQty is
                    ' the sum over all out items joined to an existing WMSOutMain. For example,
                    ' two out items of 4 and 6 give 10.
                    strUpdate = "Update WMSPalletDtl Set AllocateQty=(Select ISNULL(SUM(PreItemDtlQty),0) AS AllocateQty "
                    strUpdate = strUpdate & "From WMSOutPreItemDtl,WMSOutPreItem,WMSOutPreMain Where WMSOutPreItemDtl.OutPreItemID=WMSOutPreItem.OutPreItemID and WMSOutPreItem.OutPreMainID=WMSOutPreMain.OutPreMainID And (WMSOutPreItemDtl.PrePalletDtlID=WMSPalletDtl.PalletDtlID)),"
                    strUpdate = strUpdate & "OutPcsQty=(Select ISNULL(SUM(OutItemQty),0)  AS OutQty From WMSOutItem,WMSOutMain Where WMSOutItem.OutMainID=WMSOutMain.OutMainID And (WMSOutItem.PalletDtlID=WMSPalletDtl.PalletDtlID)),"
                    strUpdate = strUpdate & "OutPkgQty=(Select ISNULL(SUM(OutPackageQty),0)  AS OutPkgQty From WMSOutItem,WMSOutMain Where WMSOutItem.OutMainID=WMSOutMain.OutMainID And (WMSOutItem.PalletDtlID=WMSPalletDtl.PalletDtlID))"
                    strUpdate = strUpdate & " Where WMSPalletDtl.PalletDtlID=" & lPalletDtlIDs(i)
                    strComSQL = strComSQL & strUpdate & ";"
                End If
            Next

            rsCacu.MoveFirst()

            lPalletIDs = SubMakeSingleArrayInt(rsCacu, "PalletID")
            For i = 0 To lPalletIDs.Length - 1
                If G_objService.SB_MyVal(lPalletIDs(i)) > 0 Then
                    ' Pallet totals are summed from the WMSPalletDtl values. Because the batch
                    ' runs in order, the pallet-detail updates above must come first so these sums
                    ' see the new OutPcsQty and OutPkgQty.
                    strUpdate = "Update WMSPallet Set PalletPcsQty=(Select ISNULL(SUM(PalletInCount),0) From WMSPalletDtl,WMSInItem Where WMSPalletDtl.InItemID=WMSInItem.InItemID And WMSPalletDtl.PalletID=WMSPallet.PalletID),"
                    strUpdate = strUpdate & "PalletPkgQty=(Select ISNULL(SUM(PackageQty),0) From WMSPalletDtl,WMSInItem Where WMSPalletDtl.InItemID=WMSInItem.InItemID And WMSPalletDtl.PalletID=WMSPallet.PalletID),"
                    strUpdate = strUpdate & "OutPcsQty=(Select ISNULL(SUM(OutPcsQty),0) From WMSPalletDtl,WMSInItem Where WMSPalletDtl.InItemID=WMSInItem.InItemID And WMSPalletDtl.PalletID=WMSPallet.PalletID)," &
                    "OutPkgQty=(Select ISNULL(SUM(OutPkgQty),0) From WMSPalletDtl,WMSInItem Where WMSPalletDtl.InItemID=WMSInItem.InItemID And WMSPalletDtl.PalletID=WMSPallet.PalletID)"
                    strUpdate = strUpdate & " Where WMSPallet.PalletID=" & lPalletIDs(i)
                    strComSQL = strComSQL & strUpdate & ";"
                End If
            Next

            rsCacu.MoveFirst()
            lInItemIDs = SubMakeSingleArrayInt(rsCacu, "InItemID")
            For i = 0 To lInItemIDs.Length - 1
                If G_objService.SB_MyVal(lInItemIDs(i)) > 0 Then
                    ' InItemOutQty is rebuilt from every out item of this inbound item, across all
                    ' out mains, not just the current one.
                    strUpdate = "Update WMSInItem Set InItemOutQty=(Select ISNULL(SUM(OutItemQty),0) AS RealOutQty From WMSOutItem,WMSOutMain Where WMSOutItem.OutMainID=WMSOutMain.OutMainID And WMSOutItem.InItemID=WMSInItem.InItemID),"
                    strUpdate = strUpdate & "InItemOutPkgQty=(Select ISNULL(SUM(OutPackageQty),0) AS RealOutPkgQty From WMSOutItem,WMSOutMain Where WMSOutItem.OutMainID=WMSOutMain.OutMainID And WMSOutItem.InItemID=WMSInItem.InItemID)"
                    strUpdate = strUpdate & " Where InItemID=" & lInItemIDs(i)
                    strComSQL = strComSQL & strUpdate & ";"
                End If
            Next

            rsCacu.MoveFirst()
            lInMainIDs = SubMakeSingleArrayInt(rsCacu, "InMainID")
            For i = 0 To lInMainIDs.Length - 1
                If G_objService.SB_MyVal(lInMainIDs(i)) > 0 Then
                    strUpdate = "Update WMSInMain Set "
                    ' This reads InItemOutQty, which the inbound-item updates earlier in the same
                    ' batch have just refreshed, so these statements must stay after them.
                    strUpdate = strUpdate & " InMainOutQty=(Select ISNULL(SUM(InItemOutQty), 0) From WMSInItem Where WMSInItem.InMainID=WMSInMain.InMainID)"
                    strUpdate = strUpdate & " Where WMSInMain.InMainID=" & lInMainIDs(i)
                    strComSQL = strComSQL & strUpdate & ";"
                End If
            Next

            ' Every recount statement goes to the database as one batch.
            If strComSQL.Length > 0 Then
                G_objService.DB_ExecUpdateSQL(strComSQL, False)
            End If

            rsCacu.MoveFirst()

            myStkLocation = New MTLocation

            myStkLocation.SetService(G_objService)

            ' The location numbers come from the same grouped rows, one entry per row in the
            ' recordset.
            lLocationNos = SubMakeSingleArrayString(rsCacu, "LocationNo")

            myStkLocation.MakeLocationRelease(lLocationNos, 0)

        End If
        rsCacu.Close()

    End Sub

    Public Function MakeTransBill(ByVal lMyOutPreMainID As Integer) As Boolean

    End Function

    ''' <summary>
    ''' Resets every B2C express record tied to this pick list: it logs each one, then sets its
    ''' status and OutPreMainID to -1 so the record no longer belongs to the pick list.
    ''' </summary>
    Private Sub SubMakeB2CDelete(ByVal lMyOutPreMainID As Integer)
        Dim lUnReadyB2CStatusID As Integer = G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21205))
        Dim rsExpress As Recordset
        Dim strSQL As String
        ' The status comes from system value 21205; when that value reads as zero, 10 is used
        ' instead.
        If lUnReadyB2CStatusID = 0 Then lUnReadyB2CStatusID = 10
        strSQL = "Select ExpressID From B2CExpress Where OutPreMainID=" & lMyOutPreMainID
        rsExpress = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' Logging has to happen before the update, because afterwards OutPreMainID is -1 and these
        ' rows no longer match the query. Each log text includes the class field
        ' strOutPreMainFlowNo.
        Do While rsExpress.EOF = False
            G_MakeLogB2C(G_objService, SysLogType.Log_B2C_Express, "因拣货单删除(" & strOutPreMainFlowNo & ")，回到未拣货状态！", CInt(rsExpress("ExpressID").Value), -1, -1)
            rsExpress.MoveNext()
        Loop

        ' One statement resets all of the pick list's express rows, so a pick list with no express
        ' records updates nothing.
        strSQL = "Update B2CExpress Set B2CStatus=" & lUnReadyB2CStatusID & ",OutPreMainID=-1 Where OutPreMainID=" & lMyOutPreMainID

        G_objService.DB_ExecUpdateSQL(strSQL, False)

    End Sub

End Class
