' Splits one outbound picking order into two, checks that a fully readied order has serial
' barcodes for each detail line, writes B2C express logs and recomputes average prices. Both
' MakeOutPreMainSeperate overloads follow the same path. They load the order and refuse it if
' OutMainID is already set. They re-save the loaded header with Init status to create the new
' order, then copy each affected item line onto it and reduce or delete the original line. Finally
' they call CheckTotal on the original ID. Failures put their text in the shared strErrorMsg
' field. All database work goes through G_objService.
Option Strict Off
Option Explicit On

Imports System.Data
Imports ADODB
Imports CalvoBex
Imports Fennoza.AWSysScript

Partial Public Class WMSOutPreMain
    Inherits SysBaseCargo

    ''' <summary>
    ''' Builds one log statement per B2CExpress row of the order and joins them with semicolons, so
    ''' a single DB_ExecUpdateSQL call writes them all. The message text uses this instance's
    ''' strOutPreMainFlowNo, not a value read for lMyOutPreMainID.
    ''' </summary>
    Private Sub SubMakeB2COutLog(lMyOutPreMainID As Integer)
        Dim rsExp As ADODB.Recordset
        Dim strSQL, strSQL2 As String

        strSQL2 = ""
        strSQL = "Select ExpressID From B2CExpress Where OutPreMainID=" & lMyOutPreMainID
        rsExp = G_objService.DB_ExecSelectSQL(strSQL, False)
        Do While Not rsExp.EOF
            strSQL2 = strSQL2 & modSysLog.G_MakeLogB2CSQL(G_objService, modSysLog.SysLogType.Log_B2C_Express, "合并拣货单出库(" & strOutPreMainFlowNo & ")！",
                        rsExp.Fields("ExpressID").Value, -1, -1) & ";"
            rsExp.MoveNext()
        Loop
        ' With no express rows the string stays empty, and no statement is sent.
        If strSQL2.Length > 0 Then
            Call G_objService.DB_ExecUpdateSQL(strSQL2, False)
        End If
    End Sub
    ''' <summary>
    ''' Calls MakeCacuAvtPri once per cargo number on the order's items, always passing 0 as the
    ''' first argument.
    ''' </summary>
    Private Sub SubCacuAvgPri(lMyOutPreMainID As Integer)

        Dim rsAvg As ADODB.Recordset
        Dim strSQL As String
        Dim objMTMaterial As MTMaterial

        objMTMaterial = New MTMaterial
        objMTMaterial.SetService(G_objService)

        ' Distinct keeps a cargo number that appears on several item lines from being recalculated
        ' more than once.
        strSQL = "Select Distinct OutPreItemCargoNo from WMSOutPreItem Where OutPreMainID=" & lMyOutPreMainID
        rsAvg = G_objService.DB_ExecSelectSQL(strSQL, False)

        Do While rsAvg.EOF = False
            objMTMaterial.MakeCacuAvtPri(0, G_objService.SB_MyTrim(rsAvg.Fields("OutPreItemCargoNo").Value))

            rsAvg.MoveNext()
        Loop

    End Sub
    ''' <summary>
    ''' Returns True only when the order is not yet shipped, every item line is fully readied, and
    ''' no barcode allocation call fails. Shortfalls are filled through SubAllocItemDtl, and errors
    ''' are left in strErrorMsg.
    ''' </summary>
    Public Function MakeAllocItemDtl(lType As Integer, lMyOutPreMainID As Integer) As Boolean

        Dim objPreMain As WMSOutPreMain
        Dim rsPreItem As ADODB.Recordset
        Dim strSQL As String

        objPreMain = New WMSOutPreMain
        objPreMain.SetService(G_objService)

        If objPreMain.LoadFromDB(lMyOutPreMainID) = True Then
            ' A positive OutMainID means the order already has an actual outbound record, so
            ' barcodes are not assigned.
            If objPreMain.OutMainID > 0 Then
                strErrorMsg = "该订单已实际出库，不可自动配序列条码！"
                Return False
            End If

            strSQL = "Select * From WMSOutPreItem Where OutPreMainID=" & lMyOutPreMainID
            rsPreItem = G_objService.DB_ExecSelectSQL(strSQL, False)
            Do While Not rsPreItem.EOF
                ' Any line whose planned quantity differs from its readied quantity stops the
                ' whole operation before any barcode is assigned.
                If G_objService.SB_MyVal(rsPreItem.Fields("OutPreItemQty").Value) <>
                     G_objService.SB_MyVal(rsPreItem.Fields("ReadyItemQty").Value) Then
                    strErrorMsg = "未配货完成，不可自动配序列条码！"
                    Return False
                End If

                rsPreItem.MoveNext()
            Loop

            ' Takes only PreItemType 0 details whose inbound item carries barcodes
            ' (InItemBarCodeQty > 0). AllocBarCodeQty is the sum of the barcode rows already
            ' attached to each detail.
            strSQL = "Select WMSOutPreItemDtl.OutPreItemDtlID,PrePalletDtlID,PreItemDtlQty,(Select SUM(DtlBarCodeQty) From WMSOutPreItemDtlBC Where OutPreItemDtlID=WMSOutPreItemDtl.OutPreItemDtlID) As AllocBarCodeQty,InItemBarCodeQty" &
                        " from WMSOutPreItem,WMSOutPreItemDtl,WMSInItem" &
                        " Where WMSOutPreItem.OutPreItemID=WMSOutPreItemDtl.OutPreItemID And WMSOutPreItemDtl.InItemID=WMSInItem.InItemID And WMSOutPreItemDtl.PreItemType=0 And InItemBarCodeQty>0 And (WMSOutPreItem.OutPreMainID=" & lMyOutPreMainID & ")"

            rsPreItem = G_objService.DB_ExecSelectSQL(strSQL, False)
            Do While rsPreItem.EOF = False
                ' Only the missing amount is requested. For example, PreItemDtlQty 10 with
                ' AllocBarCodeQty 4 asks SubAllocItemDtl for 6.
                If G_objService.SB_MyVal(rsPreItem.Fields("PreItemDtlQty").Value) > G_objService.SB_MyVal(rsPreItem.Fields("AllocBarCodeQty").Value) Then
                    If SubAllocItemDtl(G_objService, G_objService.SB_MyVal(rsPreItem.Fields("OutPreItemDtlID").Value),
                        G_objService.SB_MyVal(rsPreItem.Fields("PrePalletDtlID").Value),
                        G_objService.SB_MyVal(rsPreItem.Fields("PreItemDtlQty").Value) - G_objService.SB_MyVal(rsPreItem.Fields("AllocBarCodeQty").Value), strErrorMsg) = False Then

                        ' The first detail that cannot be filled ends the loop with False. Details
                        ' after it are not processed.
                        Return False
                    End If
                End If

                ' Over-allocation does not fail the call. It is only written to the debug log with
                ' the detail ID.
                If G_objService.SB_MyVal(rsPreItem.Fields("PreItemDtlQty").Value) < G_objService.SB_MyVal(rsPreItem.Fields("AllocBarCodeQty").Value) Then
                    G_objService.Sys_WriteDebug("严重错误", "配货条码数量大于出库数量， OutPreItemDtlID=" &
                                                G_objService.SB_MyVal(rsPreItem.Fields("OutPreItemDtlID").Value))
                End If

                rsPreItem.MoveNext()

            Loop

            Return True

        Else
            strErrorMsg = objPreMain.ErrorMessage
            Return False
        End If

    End Function

    ''' <summary>
    ''' Automatic split that moves each item's uncovered quantity to a new order. Returns 0 when
    ''' validation fails or nothing needs splitting. Returns -1 when the new header cannot be saved.
    ''' Otherwise returns the new OutPreMainID.
    ''' </summary>
    Public Function MakeOutPreMainSeperate(lMyOutPreMainID As Integer) As Integer

        Dim bNeedSeparate As Boolean
        Dim lNewOutPreMainID As Integer

        Dim objPreMain As WMSOutPreMain
        Dim objPreItem As WMSOutPreItem
        Dim rsInItem As ADODB.Recordset

        Dim strSQL As String

        Dim decCanAlloc As Decimal
        Dim decOutPreItemQty As Decimal
        Dim decReadyItemQty As Decimal
        Dim decStkQty As Decimal

        Dim decNewOutPreItemQty As Decimal
        Dim decNewCanAlloc As Decimal
        Dim decNewReadyItemQty As Decimal
        Dim decNewStkQty As Decimal

        lNewOutPreMainID = -1

        objPreMain = New WMSOutPreMain
        objPreMain.SetService(G_objService)

        If objPreMain.LoadFromDB(lMyOutPreMainID) = False Then
            strErrorMsg = objPreMain.ErrorMessage
            Return 0
        End If

        If objPreMain.OutMainID > 0 Then
            strErrorMsg = "该订单已实际出库，不可操作！"
            Return 0
        End If

        '判断是否有需要拆分的货物
        strSQL = "Select WMSOutPreItem.OutPreItemID,WMSOutPreItem.OutPreItemQty,WMSOutPreItem.ReadyItemQty,"

        ' KPQty is computed in SQL as Fun_WMSQtyInStockNoFrz minus Fun_WMSQtyUsed for the item
        ' line. StkQty comes from Fun_WMSQtyInStock.
        strSQL = strSQL & "dbo.Fun_WMSQtyInStockNoFrz(WMSOutPreItem.OutPreItemID)-" &
                        "dbo.Fun_WMSQtyUsed(WMSOutPreItem.OutPreItemID,'') AS KPQty,"

        strSQL = strSQL & "dbo.Fun_WMSQtyInStock(WMSOutPreItem.OutPreItemID,'') AS StkQty"
        strSQL = strSQL & " From WMSOutPreItem Where WMSOutPreItem.OutPreMainID = " & lMyOutPreMainID

        ' A static cursor is opened so the same rows can be rewound with MoveFirst for the second
        ' pass.
        rsInItem = New ADODB.Recordset
        G_objService.DB_GetRecordSet(rsInItem, strSQL, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly, -1)

        If rsInItem.EOF = True Then
            strErrorMsg = "该出库计划下没有货物，不可操作！"
            rsInItem.Close()
            Return 0
        End If

        bNeedSeparate = False   '是否需要拆分为两个或多个拣货单，如果任何一个物料是不可拆分的，则无需拆分

        ' This first pass only detects a shortage. It stops at the first short item, and the
        ' second pass recomputes every line.
        Do While rsInItem.EOF = False
            decOutPreItemQty = G_objService.SB_MyVal(rsInItem.Fields("OutPreItemQty").Value)
            decReadyItemQty = G_objService.SB_MyVal(rsInItem.Fields("ReadyItemQty").Value)
            decCanAlloc = G_objService.SB_MyVal(rsInItem.Fields("KPQty").Value)
            decStkQty = G_objService.SB_MyVal(rsInItem.Fields("StkQty").Value)

            ' System value 21076 selects the test. When it is positive, the planned quantity is
            ' compared with StkQty. Otherwise it is compared with ReadyItemQty plus KPQty.
            If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21076)) > 0 Then
                If decOutPreItemQty > decStkQty Then
                    bNeedSeparate = True
                    Exit Do
                End If
            Else
                If decOutPreItemQty > decReadyItemQty + decCanAlloc Then
                    bNeedSeparate = True
                    Exit Do
                End If
            End If

            rsInItem.MoveNext()
        Loop

        If bNeedSeparate = False Then
            strErrorMsg = "此订单库存足够，不需要拆分！"
            rsInItem.Close()
            Return 0
        End If

        ' Reuses the loaded header object. It is marked Init and its flow number, order number and
        ' barcode are cleared, so SaveToDB stores it as a new header with the other fields copied
        ' and OutPreMainID then holds the new ID.
        objPreMain.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_Init
        objPreMain.MakingDate = Now
        objPreMain.MakingPersonNo = G_objService.LG_GetParaStr(101)
        objPreMain.OutPreMainFlowNo = ""
        objPreMain.OutPreMainOrder = ""
        objPreMain.OutPreMainDate = Now
        objPreMain.OutPreBarCode = ""

        If objPreMain.SaveToDB = True Then
            '增加新拣货单
            lNewOutPreMainID = objPreMain.OutPreMainID

            objPreItem = New WMSOutPreItem
            objPreItem.SetService(G_objService)

            ' Rewinds to the first item row left by the detection loop.
            rsInItem.MoveFirst()
            Do While rsInItem.EOF = False
                decNewOutPreItemQty = G_objService.SB_MyVal(rsInItem.Fields("OutPreItemQty").Value)
                decNewReadyItemQty = G_objService.SB_MyVal(rsInItem.Fields("ReadyItemQty").Value)
                decNewCanAlloc = G_objService.SB_MyVal(rsInItem.Fields("KPQty").Value)
                decNewStkQty = G_objService.SB_MyVal(rsInItem.Fields("StkQty").Value)

                If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21076)) > 0 Then
                    If decNewOutPreItemQty > decNewStkQty Then
                        ' Each short line is copied the same way. It is loaded, marked Init,
                        ' pointed at the new header and saved with the shortfall. For example,
                        ' quantity 10 with StkQty 6 gives 4 on the new line, and the original is
                        ' updated to 6.
                        If objPreItem.LoadFromDB(G_objService.SB_MyVal(rsInItem.Fields("OutPreItemID").Value)) = True Then
                            objPreItem.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_Init
                            objPreItem.OutPreMainID = objPreMain.OutPreMainID
                            objPreItem.OutPreItemQty = decNewOutPreItemQty - decNewStkQty

                            If objPreItem.SaveToDB = True Then
                                ' With no stock, the whole quantity moves, so the original line is
                                ' deleted instead of being set to 0.
                                If decNewStkQty = 0 Then
                                    objPreItem.Delete(rsInItem.Fields("OutPreItemID").Value)
                                Else
                                    strSQL = "Update WMSOutPreItem Set OutPreItemQty=" & decNewStkQty &
                                        " Where OutPreItemID=" & rsInItem.Fields("OutPreItemID").Value
                                    G_objService.DB_ExecUpdateSQL(strSQL, False)
                                End If
                            End If
                        End If
                    End If
                Else
                    If decNewOutPreItemQty > decNewReadyItemQty + decNewCanAlloc Then
                        If objPreItem.LoadFromDB(G_objService.SB_MyVal(rsInItem.Fields("OutPreItemID").Value)) = True Then
                            objPreItem.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_Init
                            objPreItem.OutPreMainID = objPreMain.OutPreMainID
                            ' Example: quantity 10, ready 2 and KPQty 3 give a new line of 5, and
                            ' the original is set to 5. The original is deleted only when StkQty
                            ' is 0.
                            objPreItem.OutPreItemQty = decNewOutPreItemQty - decNewReadyItemQty - decNewCanAlloc

                            If objPreItem.SaveToDB = True Then
                                If decNewStkQty = 0 Then
                                    objPreItem.Delete(rsInItem.Fields("OutPreItemID").Value)
                                Else
                                    strSQL = "Update WMSOutPreItem Set OutPreItemQty=" & (decNewReadyItemQty + decNewCanAlloc) &
                                        " Where OutPreItemID=" & rsInItem.Fields("OutPreItemID").Value
                                    G_objService.DB_ExecUpdateSQL(strSQL, False)
                                End If
                            End If
                        End If
                    End If
                End If

                rsInItem.MoveNext()
            Loop
        End If

        rsInItem.Close()

        ' Runs for the original order even when the new header failed to save, after any item
        ' quantities have changed.
        objPreMain.CheckTotal(lMyOutPreMainID)

        Return lNewOutPreMainID
    End Function

    ''' <summary>
    ''' Manual split. strOutPreItemIDs and strQtys are comma lists paired by position, giving which
    ''' lines move and how much. All allocation is cancelled, the chosen quantities move to a new
    ''' order, and both orders are auto-allocated again. Return values are 0, -1 or the new ID, as
    ''' in the other overload.
    ''' </summary>
    Public Function MakeOutPreMainSeperate(lMyOutPreMainID As Integer, strOutPreItemIDs As String, strQtys As String) As Integer

        Dim rsDtlData As System.Data.DataTable
        Dim objItem As WMSOutPreItem

        Dim lNewOutPreMainID As Integer
        Dim rsPreItem As ADODB.Recordset

        Dim strSQL, strWhere As String
        Dim objPreMain As WMSOutPreMain
        Dim decReadyItemQty As Decimal
        Dim I, lK As Integer

        lNewOutPreMainID = -1

        objPreMain = New WMSOutPreMain
        objPreMain.SetService(G_objService)

        If objPreMain.LoadFromDB(lMyOutPreMainID) = False Then
            strErrorMsg = objPreMain.ErrorMessage
            Return 0
        End If

        If objPreMain.OutMainID > 0 Then
            strErrorMsg = "该订单已实际出库，不可操作！"
            Return 0
        End If

        If strOutPreItemIDs.Length = 0 Then
            strErrorMsg = "请选择货物数据进行操作！"
            Return 0
        End If


        '判断入参数量
        For I = 1 To G_objService.SB_SeperateGetCount(strQtys, ",")
            ' Every quantity in the list must be positive before anything is read or changed.
            If G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strQtys, I, ",")) <= 0 Then
                strErrorMsg = "拆分数量不能为空！"
                Return 0
            End If
        Next

        decReadyItemQty = 0
        ' The readied total is taken before MakeAllocateAuto runs below. It decides whether the
        ' original order is allocated again at the end.
        rsPreItem = G_objService.DB_ExecSelectSQL("Select SUM(ReadyItemQty) As ReadyItemQty From WMSOutPreItem Where OutPreMainID=" & lMyOutPreMainID, False)
        If rsPreItem.EOF = False Then
            decReadyItemQty = G_objService.SB_MyVal(rsPreItem.Fields("ReadyItemQty").Value)
        End If

        '第一步生成子拣货单
        strWhere = ""
        For I = 1 To G_objService.SB_SeperateGetCount(strOutPreItemIDs, ",")
            ' Example: IDs "12,15" build " OR WMSOutPreItem.OutPreItemID=12 OR
            ' WMSOutPreItem.OutPreItemID=15".
            strWhere = strWhere & " OR WMSOutPreItem.OutPreItemID=" & G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strOutPreItemIDs, I, ","))
        Next

        If strWhere.Length > 0 Then
            ' Right drops the leading " OR" (three characters) and wraps the rest as " AND (...)",
            ' so only the listed lines of this order are selected.
            strWhere = " AND (" & Right(strWhere, strWhere.Length - 3) & ")"
        End If

        ' The literal 0.0000 column gives the DataTable a numeric SepQty field that the loop below
        ' fills in.
        strSQL = "Select WMSOutPreItem.OutPreItemID,WMSOutPreItem.OutPreItemQty,0.0000 AS SepQty"

        strSQL = strSQL & " From WMSOutPreItem Where WMSOutPreItem.OutPreMainID = " & lMyOutPreMainID & strWhere

        rsDtlData = G_objService.DB_ExecSelectSQLTable(strSQL, False)

        '输入的数量填入table中
        For I = 1 To G_objService.SB_SeperateGetCount(strOutPreItemIDs, ",")
            ' Copies each entered quantity to the row with the matching ID. IDs not on this order
            ' find no row and are ignored. A repeated ID keeps the last quantity given.
            For lK = 0 To rsDtlData.Rows.Count - 1
                If G_objService.SB_MyVal(rsDtlData.Rows(lK)("OutPreItemID")) = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strOutPreItemIDs, I, ",")) Then
                    rsDtlData.Rows(lK)("SepQty") = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strQtys, I, ","))
                End If
            Next

        Next

        '判断数量是否大于0，小于总数
        For lK = 0 To rsDtlData.Rows.Count - 1
            ' SepQty must be above 0 and at most OutPreItemQty. Equal is allowed and moves the
            ' whole line.
            If G_objService.SB_MyVal(rsDtlData.Rows(lK)("SepQty")) <= 0 Then
                strErrorMsg = "拆分数量不能为0!"
                Return 0
            End If
            If G_objService.SB_MyVal(rsDtlData.Rows(lK)("OutPreItemQty")) < G_objService.SB_MyVal(rsDtlData.Rows(lK)("SepQty")) Then
                strErrorMsg = "拆分数量错误!"
                Return 0
            End If
        Next

        '取消所有分配
        objPreMain.MakeAllocateCancel(lMyOutPreMainID)

        ' Same header-copy step as the automatic split. Allocation was already cancelled, so the
        ' new order starts unallocated.
        objPreMain.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_Init
        objPreMain.MakingDate = Now
        objPreMain.MakingPersonNo = G_objService.LG_GetParaStr(101)
        objPreMain.OutPreMainFlowNo = ""
        objPreMain.OutPreMainOrder = ""
        objPreMain.OutPreMainDate = Now
        objPreMain.OutPreBarCode = ""

        If objPreMain.SaveToDB = True Then
            '增加新拣货单
            lNewOutPreMainID = objPreMain.OutPreMainID

            objItem = New WMSOutPreItem
            objItem.SetService(G_objService)

            For lK = 0 To rsDtlData.Rows.Count - 1
                If objItem.LoadFromDB(G_objService.SB_MyVal(rsDtlData.Rows(lK)("OutPreItemID"))) = True Then
                    objItem.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_Init
                    objItem.OutPreMainID = objPreMain.OutPreMainID

                    Dim decPreQty As Decimal
                    ' decPreQty is what stays on the original line. For example, quantity 10 with
                    ' SepQty 4 leaves 6.
                    decPreQty = CDec(objItem.OutPreItemQty) - G_objService.SB_MyVal(rsDtlData.Rows(lK)("SepQty"))

                    objItem.OutPreItemQty = G_objService.SB_MyVal(rsDtlData.Rows(lK)("SepQty"))
                    If objItem.OutPreQtyPerPackage > 0 Then
                        ' A partial package counts as a whole one. With 6 per package, 4 pieces
                        ' give 1 package, and the SQL below gives the remaining 6 pieces
                        ' CEILING(6/6) = 1.
                        objItem.OutPrePackageQty = Math.Ceiling(objItem.OutPreItemQty / objItem.OutPreQtyPerPackage)
                    End If

                    If objItem.SaveToDB = True Then
                        ' When the full quantity moved, the original line is deleted rather than
                        ' left at 0.
                        If decPreQty = 0 Then
                            objItem.Delete(G_objService.SB_MyVal(rsDtlData.Rows(lK)("OutPreItemID")))
                        Else
                            strSQL = "Update WMSOutPreItem Set OutPreItemQty=" & decPreQty &
                            ",OutPrePackageQty = Case When OutPreQtyPerPackage>0 Then CEILING(" & decPreQty & "/OutPreQtyPerPackage) Else 0 End Where OutPreItemID=" & G_objService.SB_MyVal(rsDtlData.Rows(lK)("OutPreItemID"))
                            G_objService.DB_ExecUpdateSQL(strSQL, False)
                        End If

                    End If

                End If
            Next

        End If

        ' Header totals of the original are recomputed before either order is allocated again.
        objPreMain.CheckTotal(lMyOutPreMainID)

        '其余的自动分配
        If objPreMain.MakeAllocateAuto(5, lNewOutPreMainID, "", "", "") = False Then
            '自动分配未完全分配，再全部自动分配
            objPreMain.MakeAllocateAuto(0, lNewOutPreMainID, "", "", "")
        End If

        ' The original order is allocated again only if it held readied quantity before the cancel
        ' above.
        If decReadyItemQty > 0 Then
            '原拣货单内已配货数量分配
            If objPreMain.MakeAllocateAuto(5, lMyOutPreMainID, "", "", "") = False Then
                '自动分配未完全分配，再全部自动分配
                objPreMain.MakeAllocateAuto(0, lMyOutPreMainID, "", "", "")
            End If
        End If


        Return lNewOutPreMainID

    End Function

    ''' <summary>
    ''' Returns the distinct field values in first-seen order, reading from the current row to EOF.
    ''' The buffer is sized by RecordCount. An empty read returns a one-element array holding 0, so
    ''' callers cannot tell it from a single value of 0.
    ''' </summary>
    Private Function SubMakeSingleArrayInt(rs As ADODB.Recordset, strFieldName As String) As Integer()
        Dim avarItem(rs.RecordCount - 1) As Integer
        Dim lRow As Integer
        Dim I As Integer

        lRow = 0
        Do While rs.EOF = False
            ' The search is limited to the lRow filled slots, so the buffer's unused zero entries
            ' are not mistaken for an existing 0.
            If Array.IndexOf(avarItem, CInt(G_objService.SB_MyVal(rs.Fields(strFieldName).Value)), 0, lRow) < 0 Then
                avarItem(lRow) = G_objService.SB_MyVal(rs.Fields(strFieldName).Value)
                lRow = lRow + 1
            End If

            rs.MoveNext()
        Loop

        If lRow > 0 Then
            ' Copies the filled part into an array of exact length.
            Dim avarItem1(lRow - 1) As Integer
            For I = 0 To lRow - 1
                avarItem1(I) = avarItem(I)
            Next

            Return avarItem1
        Else
            Dim avarItem1(0) As Integer
            Return avarItem1
        End If

    End Function
    ''' <summary>
    ''' Linear search over every element. Returns True on the first equal value.
    ''' </summary>
    Private Function SubIsInArrayInt(oArr() As Integer, lMyValue As Integer) As Boolean
        Dim lRow As Integer

        For lRow = 0 To oArr.Length - 1
            If oArr(lRow) = lMyValue Then
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' String counterpart of SubMakeSingleArrayInt: trimmed values, duplicates skipped, first-seen
    ''' order. An empty read returns a one-element array whose element is Nothing.
    ''' </summary>
    Private Function SubMakeSingleArrayString(rs As ADODB.Recordset, strFieldName As String) As String()
        Dim avarItem(rs.RecordCount - 1) As String
        Dim lRow As Integer
        Dim I As Integer

        lRow = 0
        Do While rs.EOF = False
            ' Unlike the integer version, the duplicate check scans the whole buffer, including
            ' slots not yet filled.
            If SubIsInArraystring(avarItem, G_objService.SB_MyTrim(rs.Fields(strFieldName).Value)) = False Then
                avarItem(lRow) = G_objService.SB_MyTrim(rs.Fields(strFieldName).Value)
                lRow = lRow + 1
            End If

            rs.MoveNext()
        Loop

        If lRow > 0 Then
            Dim avarItem1(lRow - 1) As String
            For I = 0 To lRow - 1
                avarItem1(I) = avarItem(I)
            Next

            Return avarItem1
        Else
            Dim avarItem1(0) As String
            Return avarItem1
        End If

    End Function
    ''' <summary>
    ''' Linear scan using Visual Basic string equality. Returns on the first match.
    ''' </summary>
    Private Function SubIsInArraystring(oArr() As String, strMyValue As String) As Boolean

        Dim lRow As Integer

        For lRow = 0 To oArr.Length - 1
            If oArr(lRow) = strMyValue Then
                Return True
            End If
        Next


        Return False
    End Function
End Class
