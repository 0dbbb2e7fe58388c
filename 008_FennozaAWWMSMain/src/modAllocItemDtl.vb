' Splits an outbound quantity for one pallet detail across the inbound batch rows on that pallet
' detail, and moves selected batch rows to a new pallet. SubAllocItemDtl first recomputes the out
' and allocated totals of every batch on the pallet detail from the existing barcode allocation
' rows. It then reads the batches that still have free quantity and writes new allocation rows
' until the requested quantity is used up. SubMoveItemDtl passes each matching batch row to the
' batch object's move routine.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex

Module modAllocItemDtl

    ''' <summary>
    ''' Returns True once the batch loop ends, even when the batches run out before the whole
    ''' quantity is placed; strMyError is never set here.
    ''' </summary>
    Public Function SubAllocItemDtl(ByVal G_objService As CalvoBex.SysServer, ByVal lMyOutPreItemDtlID As Integer, ByVal lMyPrePalletDtlID As Integer, ByVal lMyDtlQty As Decimal, ByRef strMyError As String) As Boolean
        '-------------------------------------------------------------------------------
        '功能描述：自动根据货品批次分配数量到单位货品的分配详情
        '输人参数：G_objService as CalvoBex.syservernuyService, ByVal lMyOutPreItemDtlID as Integer,ByVal lMyPrePalletDtlID as Integer,ByVal lMyDtlQty as Decimal,ByRef strMyError as string
        '-------------------------------------------------------------------------------

        Dim strMySQL As String

        '先更新相关的数据
        strMySQL = "Update WMSInItemDtl Set DtlOutQty=("
        strMySQL = strMySQL & "Select ISNULL(SUM(DtlBarCodeQty),0) from WMSOutPreItemDtlBC,WMSOutPreItemDtl,WMSOutPreItem,WMSOutPreMain"
        strMySQL = strMySQL & " Where WMSOutPreItemDtlBC.OutPreItemDtlID = WMSOutPreItemDtl.OutPreItemDtlID And WMSOutPreItemDtl.OutPreItemID = WMSOutPreItem.OutPreItemID"
        strMySQL = strMySQL & " And WMSOutPreItem.OutPreMainID=WMSOutPreMain.OutPreMainID "
        strMySQL = strMySQL & " And WMSOutPreItemDtlBC.InItemDtlID =WMSInItemDtl.ItemDtlID And WMSOutPreMain.OutMainID>0)," 'MODI 20081105 已经分配但未配载的数量不能作为实发数量
        strMySQL = strMySQL & "DtlAllocateQty =("
        strMySQL = strMySQL & "Select ISNULL(SUM(DtlBarCodeQty),0) from WMSOutPreItemDtlBC,WMSOutPreItemDtl,WMSOutPreItem,WMSOutPreMain"
        strMySQL = strMySQL & " Where WMSOutPreItemDtlBC.OutPreItemDtlID = WMSOutPreItemDtl.OutPreItemDtlID And WMSOutPreItemDtl.OutPreItemID = WMSOutPreItem.OutPreItemID"
        strMySQL = strMySQL & " And WMSOutPreItem.OutPreMainID=WMSOutPreMain.OutPreMainID "
        strMySQL = strMySQL & " And WMSOutPreItemDtlBC.InItemDtlID =WMSInItemDtl.ItemDtlID)"
        strMySQL = strMySQL & " Where PalletDtlID=" & CStr(lMyPrePalletDtlID) ' 记录可以被分配的数量

        G_objService.DB_ExecUpdateSQL(strMySQL, False)


        Dim objWMSOutPreItemDtlBC As WMSOutPreItemDtlBC

        Dim lMyOutQty As Decimal
        Dim lMyAllocateQty As Decimal
        Dim rsTemp As ADODB.Recordset

        objWMSOutPreItemDtlBC = New WMSOutPreItemDtlBC
        objWMSOutPreItemDtlBC.SetService(G_objService)

        lMyOutQty = lMyDtlQty    '先记录实发数量

        '将货品批次按出库顺序排列

        strMySQL = "Select ItemDtlID,DtlQty,DtlAllocateQty,DtlOutQty From WMSInItemDtl Where (DtlQty-DtlAllocateQty)>0 And (PalletDtlID=" & CStr(lMyPrePalletDtlID) & ") Order by DtlBarCode,ItemDtlID"
        rsTemp = G_objService.DB_ExecSelectSQL(strMySQL, False)

        Do While Not rsTemp.EOF

            If lMyOutQty <= 0 Then Exit Do    '分配数量小于等于0, 不再分配
            ' Example: with 10 requested and batches that have 4 and 8 free, the first batch gets
            ' a row of 4, leaving 6. The second gets 6, which drops the remainder to 0, so the
            ' next pass exits.
            lMyAllocateQty = G_objService.SB_MyVal(rsTemp.Fields("DtlQty").Value) - G_objService.SB_MyVal(rsTemp.Fields("DtlAllocateQty").Value)
            If lMyOutQty > lMyAllocateQty Then    '实发数量大于可分配的数量

                ' One allocation object is reused for every row, so ClearData must reset it before
                ' each fill.
                objWMSOutPreItemDtlBC.ClearData(False)
                objWMSOutPreItemDtlBC.InItemDtlID = G_objService.SB_MyVal(rsTemp.Fields("ItemDtlID").Value)
                objWMSOutPreItemDtlBC.OutPreItemDtlID = lMyOutPreItemDtlID
                objWMSOutPreItemDtlBC.DtlBarCodeQty = lMyAllocateQty
                objWMSOutPreItemDtlBC.MakeFromType = 0
                ' If the save fails, the remainder is not reduced, so the same amount is tried
                ' again on the next batch.
                If objWMSOutPreItemDtlBC.SaveToDB() = True Then
                    '计算剩余的数量
                    lMyOutQty = lMyOutQty - lMyAllocateQty
                End If
            Else    '可以分配的数量大于等于实发数量
                objWMSOutPreItemDtlBC.ClearData(False)
                objWMSOutPreItemDtlBC.InItemDtlID = G_objService.SB_MyVal(rsTemp.Fields("ItemDtlID").Value)
                objWMSOutPreItemDtlBC.OutPreItemDtlID = lMyOutPreItemDtlID
                objWMSOutPreItemDtlBC.DtlBarCodeQty = lMyOutQty
                objWMSOutPreItemDtlBC.MakeFromType = 0
                If objWMSOutPreItemDtlBC.SaveToDB() = True Then
                    lMyOutQty = 0
                End If
            End If
            rsTemp.MoveNext()
        Loop

        Return True

    End Function

    Public Function SubMoveItemDtl(ByVal G_objService As CalvoBex.SysServer, ByVal lMyNewPalletDtlID As Integer, ByVal lMyNewPalletID As Integer, ByVal strAttSQL As String) As Boolean

        Dim objWMSInItemDtl As WMSInItemDtl
        objWMSInItemDtl = New WMSInItemDtl
        objWMSInItemDtl.SetService(G_objService)

        Dim strMySQL As String
        Dim rsTemp As ADODB.Recordset

        ' strAttSQL is joined onto the select by SB_AddSQLString and is the only filter. Each
        ' selected batch row is moved to the given pallet detail and pallet one at a time, and the
        ' function returns True in every case.
        strMySQL = "Select ItemDtlID From WMSInItemDtl"
        strMySQL = G_objService.SB_AddSQLString(strMySQL, strAttSQL)
        rsTemp = G_objService.DB_ExecSelectSQL(strMySQL, False)
        Do While Not rsTemp.EOF
            objWMSInItemDtl.MakeMoveItemDtl(rsTemp.Fields("ItemDtlID").Value, lMyNewPalletDtlID, lMyNewPalletID)
            rsTemp.MoveNext()
        Loop

        Return True

    End Function
End Module
