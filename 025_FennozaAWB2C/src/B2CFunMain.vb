' Moves B2C express orders through numbered statuses kept in B2CExpress.B2CStatus: confirm,
' inspection scanning (cert), weighing (WT), outbound, and the cancel, abnormal, return and sign
' branches. Most operations read the current status through G_objService, reject the call by
' filling strErrorMsg and returning False when the status does not fit, and otherwise issue an
' UPDATE and usually a G_MakeLogB2C entry. Statuses are compared with >= and <, so their numeric
' order is part of the rules. SetService must succeed before any other call, because every method
' goes through G_objService. Several scan steps also call SubExecScript after reaching a new
' status.
Imports System.Math
Imports CalvoBex
Imports Fennoza.AWWMSMain
Imports CalvoBex.SysConst
Imports CalvoBex.SysConstDB

''' <summary>
''' Stateless apart from strErrorMsg. Each public method takes an order id or a scanned code and
''' performs one status transition against the database.
''' </summary>
Public Class B2CFunMain

    Inherits SysBaseCargo

    ''' <summary>
    ''' Holds the text of the last rejected operation. Most methods do not reset it on success, so
    ''' it is only meaningful after a False result. MakeB2CScanCheckMatch also stores its success
    ''' messages here.
    ''' </summary>
    Private strErrorMsg As String

    '设置服务对象
    Public Function SetService(ByVal objSvc As SysServer) As Boolean

        ' The service is stored only when its database connection is open. On False, G_objService
        ' keeps whatever it held before.
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' When system value 21208 is positive, the method checks that the status is still below
    ''' confirm, stores the current RMB rate, and copies each item's PriceBuy into OutPreItemPriCost
    ''' before calling CheckTotal. When the value is not positive, all of that is skipped and the
    ''' order is confirmed directly.
    ''' </summary>
    Public Function MakeB2COpConfirm(ByVal lMyExpressID As Integer) As Boolean
        Dim strMySQL As String = ""
        Dim strWhere As String = ""
        Dim lB2CStatus As Integer = 0

        lB2CStatus = 0
        Dim curMyRate As Decimal

        ' This guard also covers the status check, so with the setting off, an order in any status
        ' is moved to confirm.
        If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21208)) > 0 Then
            Dim rsTmp As ADODB.Recordset

            ' If no row exists, lB2CStatus stays 0 and the status check passes.
            rsTmp = G_objService.DB_ExecSelectSQL("Select B2CStatus From B2CExpress Where (ExpressID=" & lMyExpressID & ")", False)
            If rsTmp.EOF = False Then
                lB2CStatus = G_objService.SB_MyVal(rsTmp("B2CStatus").Value)
            End If

            If lB2CStatus >= conB2CStatusConfirm Then
                strErrorMsg = "订单当前状态不可操作！"
                Return False
            End If
            ' The rate is written as a leading "FeeExchRate=...," fragment. When the setting is
            ' off, strMySQL stays empty and the final UPDATE only sets OPDateConfirm and
            ' B2CStatus.
            curMyRate = G_objService.SV_GetDefTsExchRate(SvcCurrencyTypeConstants.RMB, 0, Now)

            strMySQL &= "FeeExchRate=" & curMyRate & ","
            '计算标准金额汇总

            Dim rsItem As ADODB.Recordset
            ' This is an inner join on cargo number. Items whose OutPreItemCargoNo has no
            ' MTMaterial row are not returned, so their cost price is left untouched.
            rsItem = G_objService.DB_ExecSelectSQL("Select OutPreItemID,OutPreItemQty,OutPreItemPri,OutPreItemAmount,MaterialNameC,PriceBuy From WMSOutPreItem,MTMaterial" _
                     & " Where WMSOutPreItem.OutPreItemCargoNo=MTMaterial.MaterialNo And (ExpressID=" & lMyExpressID & ")", False)
            While Not rsItem.EOF

                ' One UPDATE is issued per item row, keyed by OutPreItemID.
                G_objService.DB_ExecUpdateSQL("Update WMSOutPreItem Set OutPreItemPriCost=" & G_objService.SB_MyVal(rsItem("PriceBuy").Value) _
                     & " Where WMSOutPreItem.OutPreItemID=" & G_objService.SB_MyVal(rsItem("OutPreItemID").Value), False)

                rsItem.MoveNext()
            End While

            Dim objExp As B2CExpress = New B2CExpress()

            objExp.SetService(G_objService)

            ' CheckTotal is called only after every item's cost has been written in the loop
            ' above.
            objExp.CheckTotal(lMyExpressID)
        End If

        ' The status is set to confirm together with the optional rate fragment built above.
        strMySQL = "Update B2CExpress Set " & strMySQL & "OPDateConfirm=GetDate()," & "B2CStatus=" & conB2CStatusConfirm & " Where ExpressID=" & lMyExpressID & vbCrLf

        G_objService.DB_ExecUpdateSQL(strMySQL, False)

        ' The log entry is written and True is returned whatever DB_ExecUpdateSQL reported.
        G_MakeLogB2C(G_objService, SysLogType.Log_B2C_Express, "订单审核成功!", lMyExpressID, -1, -1)
        Return True
    End Function

    ''' <summary>
    ''' Undoes a confirm, sending the order back to conB2CStatusNew. This is allowed only while no
    ''' pick list is attached (OutPreMainID not above 0) and the status is exactly confirm.
    ''' </summary>
    Public Function MakeB2COpConfirmCancel(ByVal lMyExpressID As Integer) As Boolean
        Dim lB2CStatus As Integer = 0
        Dim rsTmp As ADODB.Recordset

        rsTmp = G_objService.DB_ExecSelectSQL("Select B2CStatus,OutPreMainID,OrderBillID,OutMainID,InMainID From B2CExpress Where ExpressID=" & lMyExpressID, False)
        If Not rsTmp.EOF Then
            If G_objService.SB_MyVal(rsTmp("OutPreMainID").Value) > 0 Then
                strErrorMsg = "已经拣货，不可取消审核！"
                Return False
            End If

            lB2CStatus = G_objService.SB_MyVal(rsTmp("B2CStatus").Value)
            If lB2CStatus <> conB2CStatusConfirm Then
                strErrorMsg = "订单当前状态不可操作！"
                Return False
            End If
        Else
            ' An unknown ExpressID fails with an empty message, so callers cannot tell it apart by
            ' ErrorMessage.
            strErrorMsg = ""
            Return False
        End If

        Dim strMySQL As String

        ' The log is written before the UPDATE, so the entry exists even if the update then fails.
        G_MakeLogB2C(G_objService, SysLogType.Log_B2C_Express, "订单取消审核!", lMyExpressID, -1, -1)

        strMySQL = "Update B2CExpress Set B2CStatus=" & conB2CStatusNew & " Where ExpressID=" & lMyExpressID
        Return G_objService.DB_ExecUpdateSQL(strMySQL, False)
    End Function

    Public Function MakeB2COpCert(ByVal lMyExpressID As Integer) As Boolean

    End Function

    ''' <summary>
    ''' Undoes inspection. The order must be exactly in cert; a missing row leaves lB2CStatus at 0,
    ''' which fails this test unless conB2CStatusCert is 0.
    ''' </summary>
    Public Function MakeB2COpCertCancel(ByVal lMyExpressID As Integer) As Boolean
        Dim lB2CStatus As Integer = 0
        Dim rsTmp As ADODB.Recordset
        rsTmp = G_objService.DB_ExecSelectSQL("Select B2CStatus,OutPreMainID From B2CExpress Where (ExpressID=" & lMyExpressID & ")", False)
        If rsTmp.EOF = False Then
            lB2CStatus = G_objService.SB_MyVal(rsTmp("B2CStatus").Value)
        End If
        If lB2CStatus <> conB2CStatusCert Then
            strErrorMsg = "订单当前状态不可操作！"
            Return False
        End If

        Dim strMySQL As String

        Dim lBackStatus As Integer

        ' The rollback target comes from system value 21211. A value of 0 (unset or non-numeric)
        ' falls back to 10, the same literal that MakeB2CScanCheckCancel writes.
        lBackStatus = G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21211))

        If lBackStatus = 0 Then
            lBackStatus = 10
        End If

        G_MakeLogB2C(G_objService, SysLogType.Log_B2C_Express, "订单取消验货!", lMyExpressID, -1, -1)

        strMySQL = "Update B2CExpress Set B2CStatus=" & lBackStatus _
                    & ",B2CSignDate=GetDate()" _
                    & " Where ExpressID=" & lMyExpressID

        Return G_objService.DB_ExecUpdateSQL(strMySQL, False)
    End Function
    ''' <summary>
    ''' Manual weighing mark, accepted for any status below WT. Unlike MakeB2CScanWeight, it records
    ''' no weight and fires no script.
    ''' </summary>
    Public Function MakeB2COpWT(ByVal lMyExpressID As Integer) As Boolean
        Dim lB2CStatus As Integer = 0
        Dim rsTmp As ADODB.Recordset
        rsTmp = G_objService.DB_ExecSelectSQL("Select B2CStatus From B2CExpress Where (ExpressID=" & lMyExpressID & ")", False)
        If rsTmp.EOF = False Then
            lB2CStatus = G_objService.SB_MyVal(rsTmp("B2CStatus").Value)
        End If
        If lB2CStatus >= conB2CStatusWT Then
            strErrorMsg = "订单当前状态不可操作！"
            Return False
        End If

        Dim strMySQL As String
        G_MakeLogB2C(G_objService, SysLogType.Log_B2C_Express, "订单成功!", lMyExpressID, -1, -1)

        strMySQL = "Update B2CExpress Set OPDateWT=GetDate()," _
            & "B2CStatus=" & conB2CStatusWT _
            & ",B2CSignDate=GetDate() Where ExpressID=" & lMyExpressID

        Return G_objService.DB_ExecUpdateSQL(strMySQL, False)
    End Function
    ''' <summary>
    ''' Undoes weighing, accepted only from exactly WT.
    ''' </summary>
    Public Function MakeB2COpWTCancel(ByVal lMyExpressID As Integer) As Boolean
        Dim lB2CStatus As Integer = 0
        Dim rsTmp As ADODB.Recordset
        rsTmp = G_objService.DB_ExecSelectSQL("Select B2CStatus,OutPreMainID From B2CExpress Where (ExpressID=" & lMyExpressID & ")", False)
        If rsTmp.EOF = False Then
            lB2CStatus = G_objService.SB_MyVal(rsTmp("B2CStatus").Value)
        End If
        If lB2CStatus <> conB2CStatusWT Then
            strErrorMsg = "订单当前状态不可操作！"
            Return False
        End If

        Dim strMySQL As String

        Dim lBackStatus As Integer

        ' The rollback target comes from system value 21221. When it is 0, the order drops back to
        ' conB2CStatusCert.
        lBackStatus = G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21221))

        If lBackStatus = 0 Then
            lBackStatus = conB2CStatusCert
        End If

        G_MakeLogB2C(G_objService, SysLogType.Log_B2C_Express, "订单取消称重!", lMyExpressID, -1, -1)

        strMySQL = "Update B2CExpress Set B2CStatus=" & lBackStatus _
        & ",B2CSignDate=GetDate()" _
        & " Where ExpressID=" & lMyExpressID

        Return G_objService.DB_ExecUpdateSQL(strMySQL, False)
    End Function

    ''' <summary>
    ''' Sets the order to conB2CStatusReturn with no status check and stamps B2CInSiteTime5 with the
    ''' server time.
    ''' </summary>
    Public Function MakeB2COpAbnormal(ByVal lMyExpressID As Integer) As Boolean
        Dim strMySQL As String

        G_MakeLogB2C(G_objService, SysLogType.Log_B2C_Express, "订单取消!", lMyExpressID, -1, -1)

        strMySQL = "Update B2CExpress Set B2CStatus=" & conB2CStatusReturn _
                    & ",B2CInSiteTime5=GetDate()" _
                    & " Where ExpressID=" & lMyExpressID

        Return G_objService.DB_ExecUpdateSQL(strMySQL, False)
    End Function

    ''' <summary>
    ''' Restores an abnormal order to confirm without checking its current status. It resets
    ''' B2CInSiteTime5 to 1900-01-01, the value this code uses in place of a cleared date.
    ''' </summary>
    Public Function MakeB2COpAbnormalCancel(ByVal lMyExpressID As Integer) As Boolean
        Dim strMySQL As String

        G_MakeLogB2C(G_objService, SysLogType.Log_B2C_Express, "订单恢复（已审核）!", lMyExpressID, -1, -1)

        strMySQL = "Update B2CExpress Set B2CStatus=" & conB2CStatusConfirm _
                    & ",B2CInSiteTime5='1900-01-01'" _
                    & " Where ExpressID=" & lMyExpressID

        Return G_objService.DB_ExecUpdateSQL(strMySQL, False)
    End Function

    '客户丢弃操作
    Public Function MakeB2COpReturn(ByVal lMyExpressID As Integer, ByVal strRetNote As String) As Boolean
        ' Sets the order to conB2CStatusDestroy with no status check and stores the note. The note
        ' is escaped with SB_FormatSQLString because it is embedded in quotes.
        G_MakeLogB2C(G_objService, SysLogType.Log_B2C_Express, "订单退货!", lMyExpressID, -1, -1)

        Dim strMySQL As String

        strMySQL = "Update B2CExpress Set B2CStatus=" & conB2CStatusDestroy _
                    & ",RetunNote='" & G_objService.SB_FormatSQLString(strRetNote) & "' Where ExpressID=" & lMyExpressID

        Return G_objService.DB_ExecUpdateSQL(strMySQL, False)
    End Function

    '客户丢弃取消
    Public Function MakeB2COpReturnCancel(ByVal lMyExpressID As Integer) As Boolean

    End Function

    '退单审核
    Public Function MakeB2COpRetConfirm(ByVal lMyExpressID As Integer) As Boolean
        ' The return process uses ReturnStatus as a second ladder built from the same constants: 0
        ' moves to conB2CStatusConfirm here, then MakeB2COpRetDestory moves it to
        ' conB2CStatusDestroy. Both steps require B2CStatus to equal conB2CStatusDestroy, as set
        ' by MakeB2COpReturn.
        Dim rsB2C As ADODB.Recordset
        Dim strMySQL As String
        rsB2C = G_objService.DB_ExecSelectSQL("Select B2CStatus,ReturnStatus From B2CExpress Where ExpressID=" & lMyExpressID, False)
        If rsB2C.EOF = False Then
            If G_objService.SB_MyVal(rsB2C("B2CStatus").Value) <> conB2CStatusDestroy Then
                strErrorMsg = "订单必须为退货状态!"
                Return False
            End If
            If G_objService.SB_MyVal(rsB2C("ReturnStatus").Value) <> 0 Then
                strErrorMsg = "退单当前状态错误!"
                Return False
            End If
            strMySQL = "Update B2CExpress Set ReturnStatus=" & conB2CStatusConfirm & " Where ExpressID=" & lMyExpressID
            ' The UPDATE result is ignored; True is returned once the checks pass.
            G_objService.DB_ExecUpdateSQL(strMySQL, False)
            G_MakeLogB2C(G_objService, SysLogType.Log_B2C_Express, "退单审核成功!", lMyExpressID, -1, -1)
            Return True
        Else
            strErrorMsg = "未找到对应的订单ID!"
            Return False
        End If
    End Function

    ''' <summary>
    ''' Second return step. It requires ReturnStatus to already equal conB2CStatusConfirm, so
    ''' calling it before MakeB2COpRetConfirm fails with the status error.
    ''' </summary>
    Public Function MakeB2COpRetDestory(ByVal lMyExpressID As Integer) As Boolean
        Dim rsB2C As ADODB.Recordset
        Dim strMySQL As String
        rsB2C = G_objService.DB_ExecSelectSQL("Select B2CStatus,ReturnStatus From B2CExpress Where ExpressID=" & lMyExpressID, False)
        If rsB2C.EOF = False Then
            If G_objService.SB_MyVal(rsB2C("B2CStatus").Value) <> conB2CStatusDestroy Then
                strErrorMsg = "订单必须为退货状态!"
                Return False
            End If
            If G_objService.SB_MyVal(rsB2C("ReturnStatus").Value) <> conB2CStatusConfirm Then
                strErrorMsg = "退单当前状态错误!"
                Return False
            End If
            strMySQL = "Update B2CExpress Set ReturnStatus=" & conB2CStatusDestroy & " Where ExpressID=" & lMyExpressID
            G_objService.DB_ExecUpdateSQL(strMySQL, False)
            G_MakeLogB2C(G_objService, SysLogType.Log_B2C_Express, "退单销毁成功!", lMyExpressID, -1, -1)
            Return True
        Else
            strErrorMsg = "未找到对应的订单ID!"
            Return False
        End If
    End Function

    '客户签收
    Public Function MakeB2COpCustom(ByVal lMyExpressID As Integer) As Boolean
        ' Marks the order signed and stamps B2CSignDate, with no status check and no log entry.
        Dim strMySQL As String

        strMySQL = "Update B2CExpress Set B2CStatus=" & conB2CStatusSign _
                    & ",B2CSignDate=GetDate() Where ExpressID=" & lMyExpressID

        Return G_objService.DB_ExecUpdateSQL(strMySQL, False)
    End Function

    '客户取消
    Public Function MakeB2COpCustomCancel(ByVal lMyExpressID As Integer) As Boolean
        ' Puts the order back to confirm from any status and overwrites B2CSignDate with the
        ' current time.
        Dim strMySQL As String

        strMySQL = "Update B2CExpress Set B2CStatus=" & conB2CStatusConfirm _
                    & ",B2CSignDate=GetDate() Where ExpressID=" & lMyExpressID

        Return G_objService.DB_ExecUpdateSQL(strMySQL, False)
    End Function

    ''' <summary>
    ''' Collapses the items of every express order under one order bill into one new WMSOutPreItem
    ''' row per cargo number and price. For example, two orders each holding 3 of cargo A at 5.00
    ''' give one row with qty 6 and amount 30.00. The same cargo at two different prices gives two
    ''' rows.
    ''' </summary>
    Public Function MakeOBLMatFee(ByVal lOPType As Integer, ByVal lMyOrderBillID As Integer) As Boolean
        Dim strMySQL As String
        strMySQL = "Select OutPreItemCargoNo,OutPreItemPri,SUM(OutPreItemQty) AS TotalQty From WMSOutPreItem,B2CExpress Where WMSOutPreItem.ExpressID=B2CExpress.ExpressID And B2CExpress.OrderBillID=" & lMyOrderBillID

        strMySQL &= " Group By OutPreItemCargoNo,OutPreItemPri" & " Order By OutPreItemCargoNo,OutPreItemPri "

        Dim rsOPMat As ADODB.Recordset
        rsOPMat = G_objService.DB_ExecSelectSQL(strMySQL, False)

        Dim ObjOut As WMSOutPreItem
        ObjOut = New WMSOutPreItem

        ObjOut.SetService(G_objService)

        While rsOPMat.EOF = False

            ' The single WMSOutPreItem instance is reset with ClearData before each group is
            ' filled, then saved once per group.
            ObjOut.ClearData(False)

            ObjOut.OrderBillID = lMyOrderBillID

            ObjOut.OutPreItemCargoNo = G_objService.SB_MyTrim(rsOPMat("OutPreItemCargoNo").Value)
            ObjOut.OutPreItemPri = CDec(G_objService.SB_MyVal(rsOPMat("OutPreItemPri").Value))
            ObjOut.OutPreItemQty = CDec(G_objService.SB_MyVal(rsOPMat("TotalQty").Value))
            ' The amount is recomputed from the summed quantity instead of summing stored
            ' OutPreItemAmount values.
            ObjOut.OutPreItemAmount = ObjOut.OutPreItemPri * ObjOut.OutPreItemQty
            ObjOut.SaveToDB()

            rsOPMat.MoveNext()

        End While

        ' Returns True even when the bill has no items; SaveToDB results are not checked.
        Return True
    End Function

    '设置快递单号
    Public Function MakeB2CBarCodeGrp(ByVal lOutPreMainID As Integer, ByVal strStartBarCode As String, _
                                      ByVal strExpressCompanyNo As String) As Boolean
        ' An empty start code is rejected before any query, because every barcode is derived from
        ' it.
        If strStartBarCode.Length = 0 Then
            strErrorMsg = "起始快递单号不能为空!"
            Return False
        End If
        Dim strMySQL As String = "", strTmpSQL As String, strSetExp As String
        strSetExp = ""

        If strExpressCompanyNo.Length > 0 Then
            ' The carrier number is appended to every UPDATE only when supplied. Otherwise
            ' ExpressCorpNo is left as it was.
            strSetExp = ",ExpressCorpNo='" & Replace(strExpressCompanyNo, "'", "''") & "'"
        End If
        Dim ic As Integer
        ic = 0
        ' Only orders of this pick list that still have an empty B2CBarCode are numbered. With no
        ' ORDER BY, the offsets follow the order in which the recordset returns the rows.
        strTmpSQL = "Select ExpressID From B2CExpress Where B2CBarCode='' And OutPreMainID=" & lOutPreMainID
        Dim rs As ADODB.Recordset
        rs = G_objService.DB_ExecSelectSQL(strTmpSQL, False)

        While rs.EOF = False
            ' Each order gets SB_AddStringCount(start, ic), with ic counting 0, 1, 2 and so on.
            ' All UPDATEs are joined with ";" and sent as one batch.
            strMySQL &= "Update B2CExpress Set B2CBarCode='" & Replace(G_objService.SB_AddStringCount(strStartBarCode, ic), "'", "''") & "'" & strSetExp _
                        & " Where ExpressID=" & G_objService.SB_MyTrim(rs("ExpressID").Value) & ";"
            rs.MoveNext()
            ic += 1
        End While

        ' When no order needed a code, nothing is executed and the call succeeds.
        If strMySQL.Length > 0 Then
            Return G_objService.DB_ExecUpdateSQL(strMySQL, False)
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Asks B2CExpress.MakeUseStkCode for a code for each pick-list order without a barcode, in
    ''' ExpressID order. Failures do not stop the loop; their messages are collected.
    ''' </summary>
    Public Function MakeB2CStkBarCode(ByVal lOutPreMainID As Integer) As Boolean
        Dim objExp As B2CExpress = New B2CExpress()
        objExp.SetService(G_objService)

        strErrorMsg = ""
        Dim strTmpSQL As String
        Dim rsExp As ADODB.Recordset

        strTmpSQL = "Select ExpressID From B2CExpress Where B2CBarCode='' And OutPreMainID=" & lOutPreMainID & " Order By ExpressID"
        rsExp = G_objService.DB_ExecSelectSQL(strTmpSQL, False)

        While rsExp.EOF = False
            If objExp.MakeUseStkCode(G_objService.SB_MyVal(rsExp("ExpressID").Value)) = True Then
            Else
                ' "<BR>" is appended even when ErrorMessage is empty, so any failure makes
                ' strErrorMsg non-empty and the method returns False.
                strErrorMsg &= objExp.ErrorMessage & "<BR>"
            End If
            rsExp.MoveNext()
        End While

        If strErrorMsg.Length = 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    '验货扫描
    Public Function MakeB2CScanCheck(ByVal strMyB2CTraceCode As String, ByVal strMyMatBarCode As String, _
                                     ByRef lExpressID As Integer, ByRef lResultType As Integer, _
                                     ByRef lTotalQty As Integer, ByRef lScanQty As Integer) As Boolean


        ' All ByRef outputs are reset first, so on any early False, lResultType is 0, the counts
        ' are 0, and lExpressID is -1 unless the order was found.
        lResultType = 0
        lTotalQty = 0
        lScanQty = 0
        lExpressID = -1
        Dim rsExp As ADODB.Recordset
        Dim strMySQL As String = "Select B2CExpress.ExpressID,B2CExpress.B2CStatus,WMSOutPreItem.OutPreItemID,OutPreItemQty,OutPreItemOutQty,MaterialBarCode from WMSOutPreItem,MTMaterial,B2CExpress"

        strMySQL &= " Where WMSOutPreItem.OutPreItemCargoNo=MTMaterial.MaterialNo And WMSOutPreItem.ExpressID=B2CExpress.ExpressID"

        ' One row is returned per item of the order with this trace code. Status and ExpressID are
        ' repeated on every row, so the first row is enough for them.
        strMySQL &= " And B2CExpress.B2CTraceCode='" & Replace(strMyB2CTraceCode, "'", "''") & "'"
        rsExp = New ADODB.Recordset

        ' A static cursor is opened because the recordset is walked twice; MoveFirst below needs a
        ' scrollable cursor.
        G_objService.DB_GetRecordSet(rsExp, strMySQL, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly, -1)

        Dim lB2CStatus As Integer
        If rsExp.EOF = True Then
            strErrorMsg = "未找到此订单信息!"
            Return False
        Else
            lExpressID = G_objService.SB_MyVal(rsExp("ExpressID").Value)
            lB2CStatus = G_objService.SB_MyVal(rsExp("B2CStatus").Value)

            If lB2CStatus >= conB2CStatusCert Then
                strErrorMsg = "订单状态错误!(" & G_objService.CO_ConvertToString(AllConstants.enumB2CStatus, lB2CStatus) & ")"
                Return False
            End If

            ' Totals are summed over all item rows. For example, items of qty 2 and 1 with 1 and 0
            ' already scanned give lTotalQty 3 and lScanQty 1.
            While rsExp.EOF = False
                lTotalQty += G_objService.SB_MyVal(rsExp("OutPreItemQty").Value)
                lScanQty += G_objService.SB_MyVal(rsExp("OutPreItemOutQty").Value)
                rsExp.MoveNext()
            End While

            If lTotalQty - lScanQty <= 0 Then
                strErrorMsg = "验货数量完成，不可操作!"
                Return False
            End If

            ' An empty material barcode turns the call into a query: it returns True with the
            ' totals filled and changes nothing.
            If strMyMatBarCode.Length = 0 Then
                Return True
            End If

            rsExp.MoveFirst()

            While rsExp.EOF = False
                ' The first row whose MaterialBarCode equals the trimmed scan decides the outcome,
                ' whether it still needs units or is already full.
                If strMyMatBarCode = G_objService.SB_MyTrim(rsExp("MaterialBarCode").Value) Then
                    If G_objService.SB_MyVal(rsExp("OutPreItemQty").Value) > G_objService.SB_MyVal(rsExp("OutPreItemOutQty").Value) Then
                        ' lScanQty now includes this scan. In the example above, scanning the
                        ' qty-2 item gives 2 of 3, so lResultType is 2; a further scan that
                        ' reaches 3 of 3 gives lResultType 1.
                        lScanQty += 1
                        If lTotalQty - lScanQty <= 0 Then
                            lResultType = 1
                        Else
                            lResultType = 2
                        End If
                        strMySQL = "Update WMSOutPreItem Set OutPreItemOutQty=OutPreItemOutQty+1 Where WMSOutPreItem.OutPreItemID =" & rsExp("OutPreItemID").Value

                        If lResultType = 1 Then
                            ' On the scan that completes the order, the status change to cert is
                            ' added to the same batch as the item increment. The log entry and
                            ' script 98021 run before the batch executes.
                            strMySQL &= ";Update B2CExpress Set OPDateCert=GetDate(),B2CStatus=" & conB2CStatusCert & " Where B2CExpress.ExpressID=" & G_objService.SB_MyVal(rsExp("ExpressID").Value)

                            G_MakeLogB2C(G_objService, SysLogType.Log_B2C_Express, "订单验货成功!", lExpressID, -1, -1)

                            SubExecScript(G_objService, 98021, lExpressID, SysConst.SysB2CStatus.conB2CStatusCert, -1)

                        End If

                        Return G_objService.DB_ExecUpdateSQL(strMySQL, False)
                    Else
                        strErrorMsg = "此商品扫描数量已一致，不可操作!"
                        Return False
                    End If
                End If
                rsExp.MoveNext()
            End While
            strErrorMsg = "订单不包括" & strMyMatBarCode & "商品!"
            Return False
        End If

    End Function

    ''' <summary>
    ''' Finds the order by pick-list barcode plus material barcode, among item rows not yet scanned
    ''' (OutPreItemOutQty below 1), and takes the first match. That single scan marks the item and
    ''' moves the whole order to cert, whatever its other items are.
    ''' </summary>
    Public Function MakeB2CScanCheckSingle(ByVal strMyOutPreBarCode As String, ByVal strMyMatBarCode As String, ByRef lExpressID As Integer) As Boolean

        Dim rsExp As ADODB.Recordset
        lExpressID = -1
        Dim strMySQL As String = "Select WMSOutPreItem.ExpressID,WMSOutPreItem.OutPreItemID,B2CExpress.B2CStatus From WMSOutPreItem,B2CExpress,WMSOutPreMain,MTMaterial Where "

        strMySQL &= " WMSOutPreItem.ExpressID = B2CExpress.ExpressID And B2CExpress.OutPreMainID = WMSOutPreMain.OutPreMainID And WMSOutPreItem.OutPreItemCargoNo=MTMaterial.MaterialNo "

        strMySQL &= " And OutPreItemOutQty <1"

        strMySQL &= " And (WMSOutPreMain.OutPreBarCode='" & Replace(strMyOutPreBarCode, "'", "''") & "'"

        strMySQL &= " And MTMaterial.MaterialBarCode='" & Replace(strMyMatBarCode, "'", "''") & "')"
        rsExp = New ADODB.Recordset

        G_objService.DB_GetRecordSet(rsExp, strMySQL, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly, -1)

        Dim lB2CStatus As Integer
        If rsExp.EOF = True Then
            strErrorMsg = "未找到符合条件订单!"
            Return False
        Else
            lExpressID = G_objService.SB_MyVal(rsExp("ExpressID").Value)
            lB2CStatus = G_objService.SB_MyVal(rsExp("B2CStatus").Value)

            ' The joined row's status is checked, so an order already in cert or beyond is
            ' rejected even if it has an unscanned item.
            If lB2CStatus >= conB2CStatusCert Then
                strErrorMsg = "订单状态错误!(" & G_objService.CO_ConvertToString(AllConstants.enumB2CStatus, lB2CStatus) & ")"
                Return False
            End If

            strMySQL = "Update WMSOutPreItem Set OutPreItemOutQty=OutPreItemOutQty+1 Where WMSOutPreItem.OutPreItemID =" & rsExp("OutPreItemID").Value
            strMySQL &= ";Update B2CExpress Set OPDateCert=GetDate(),B2CStatus=" & conB2CStatusCert & " Where B2CExpress.ExpressID=" & G_objService.SB_MyVal(rsExp("ExpressID").Value)
            ' The increment and the status change are sent as one batch. Its result is ignored,
            ' and the log and script always follow.
            G_objService.DB_ExecUpdateSQL(strMySQL, False)
            G_MakeLogB2C(G_objService, SysLogType.Log_B2C_Express, "订单单品验货成功!", lExpressID, -1, -1)
            SubExecScript(G_objService, 98021, lExpressID, SysConst.SysB2CStatus.conB2CStatusCert, -1)
            Return True

        End If
    End Function

    '取消验货操作
    Public Function MakeB2CScanCheckCancel(ByRef lExpressID As Integer) As Boolean

        ' Allowed only from exactly cert. It zeroes OutPreItemOutQty on every item of the order,
        ' so inspection restarts from nothing. lExpressID is ByRef but is not changed.
        Dim rsTmp As ADODB.Recordset
        rsTmp = G_objService.DB_ExecSelectSQL("Select B2CStatus From B2CExpress Where ExpressID=" & lExpressID, False)
        If rsTmp.EOF = False Then
            If G_objService.SB_MyVal(rsTmp("B2CStatus").Value) = conB2CStatusCert Then
                Dim strMySQL As String

                strMySQL = "Update WMSOutPreItem Set OutPreItemOutQty=0 Where ExpressID=" & lExpressID
                ' The status is set back to the literal 10, not to a system value as
                ' MakeB2COpCertCancel does.
                strMySQL &= ";Update B2CExpress Set B2CStatus=" & 10 & " Where ExpressID=" & lExpressID
                G_objService.DB_ExecUpdateSQL(strMySQL, False)
                G_MakeLogB2C(G_objService, SysLogType.Log_B2C_Express, "订单取消验货成功!", lExpressID, -1, -1)
                Return True
            Else
                strErrorMsg = "当前订单状态错误，请检查!"
                Return False
            End If
        Else
            strErrorMsg = "未找到对应的订单ID!"
            Return False
        End If

    End Function

    ''' <summary>
    ''' Pick-wall scan: the pick-list barcode and material barcode select the first order item that
    ''' still needs units. lIndex returns that order's B2CFeeID, and lResultType reports progress.
    ''' On False, lResultType keeps the value the caller passed in.
    ''' </summary>
    Public Function MakeB2CScanCheckMatch(ByVal strMyOutPreBarCode As String, ByVal strMyMatBarCode As String, _
    ByRef lResultType As Integer, ByRef lExpressID As Integer, ByRef lIndex As Integer) As Boolean

        Dim rsExp As ADODB.Recordset
        lExpressID = -1
        lIndex = -1
        Dim strMySQL As String = "Select WMSOutPreItem.ExpressID,WMSOutPreItem.OutPreItemID,B2CExpress.B2CStatus,B2CExpress.B2CFeeID,B2CTraceCode,OutPreItemQty,OutPreItemOutQty From WMSOutPreItem,B2CExpress,WMSOutPreMain,MTMaterial Where "

        strMySQL &= " WMSOutPreItem.ExpressID = B2CExpress.ExpressID And B2CExpress.OutPreMainID = WMSOutPreMain.OutPreMainID And WMSOutPreItem.OutPreItemCargoNo=MTMaterial.MaterialNo "

        ' Only rows with units still outstanding qualify, so a fully scanned item of one order
        ' lets the next order with the same product match.
        strMySQL &= " And (OutPreItemQty-OutPreItemOutQty)>0"

        strMySQL &= " And (WMSOutPreMain.OutPreBarCode='" & Replace(strMyOutPreBarCode, "'", "''") & "'"

        strMySQL &= " And MTMaterial.MaterialBarCode='" & Replace(strMyMatBarCode, "'", "''") & "')"
        rsExp = New ADODB.Recordset

        G_objService.DB_GetRecordSet(rsExp, strMySQL, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly, -1)

        Dim lB2CStatus As Integer

        Dim strMyTraceCode As String

        If rsExp.EOF = True Then
            strErrorMsg = "未找到符合条件订单!"
            Return False
        Else
            lExpressID = G_objService.SB_MyVal(rsExp("ExpressID").Value)

            lIndex = G_objService.SB_MyVal(rsExp("B2CFeeID").Value)

            strMyTraceCode = G_objService.SB_MyTrim(rsExp("B2CTraceCode").Value)

            lB2CStatus = G_objService.SB_MyVal(rsExp("B2CStatus").Value)

            If lB2CStatus >= conB2CStatusCert Then
                strErrorMsg = "订单状态错误!(" & G_objService.CO_ConvertToString(AllConstants.enumB2CStatus, lB2CStatus) & ")"
                Return False
            End If

            ' The increment is applied at once; the remaining checks use the quantities read
            ' before it.
            strMySQL = "Update WMSOutPreItem Set OutPreItemOutQty=OutPreItemOutQty+1 Where WMSOutPreItem.OutPreItemID =" & rsExp("OutPreItemID").Value

            G_objService.DB_ExecUpdateSQL(strMySQL, False)

            ' The +1 accounts for the scan just written. With qty 3 and out 1, 3 > 2, so the item
            ' still needs units and lResultType is 1. With qty 2 and out 1, 2 > 2 is false, so the
            ' method goes on to check the whole order.
            If G_objService.SB_MyVal(rsExp("OutPreItemQty").Value) > G_objService.SB_MyVal(rsExp("OutPreItemOutQty").Value) + 1 Then
                lResultType = 1
                strErrorMsg = "货物验货成功!"
                Return True
            End If

            ' Any other item of the order still short means the order is not complete, so
            ' lResultType is 1.
            strMySQL = "Select OutPreItemID From WMSOutPreItem Where (OutPreItemQty-OutPreItemOutQty)>0 And (ExpressID=" & lExpressID & ")"
            rsExp = G_objService.DB_ExecSelectSQL(strMySQL, False)
            If rsExp.EOF Then
                ' Every item of the order is now full: the order moves to cert, the entry is
                ' logged and script 98021 runs.
                strMySQL = "Update B2CExpress Set OPDateCert=GetDate(),B2CStatus=" & conB2CStatusCert & " Where B2CExpress.ExpressID=" & lExpressID
                G_objService.DB_ExecUpdateSQL(strMySQL, False)
                G_MakeLogB2C(G_objService, SysLogType.Log_B2C_Express, "订单拣货墙验货成功!", lExpressID, -1, -1)
                SubExecScript(G_objService, 98021, lExpressID, SysConst.SysB2CStatus.conB2CStatusCert, -1)

                ' Looks for orders in the same pick list still below cert. None left gives
                ' lResultType 3; otherwise 2, with the finished order's trace code in the message.
                strMySQL = "Select  B2CExpress.ExpressID From B2CExpress,WMSOutPreMain Where B2CExpress.OutPreMainID = WMSOutPreMain.OutPreMainID"

                strMySQL &= " And B2CExpress.B2CStatus<" & conB2CStatusCert

                strMySQL &= " And (WMSOutPreMain.OutPreBarCode='" & Replace(strMyOutPreBarCode, "'", "''") & "')"

                rsExp = G_objService.DB_ExecSelectSQL(strMySQL, False)

                If rsExp.EOF Then
                    lResultType = 3
                    strErrorMsg = "合并拣货单全部验货成功!"
                    Return True
                End If

                lResultType = 2
                strErrorMsg = "订单" & strMyTraceCode & "验货成功!"
                Return True
            Else
                lResultType = 1
                strErrorMsg = "货物验货成功!"
                Return True
            End If
        End If

    End Function

    ''' <summary>
    ''' Records the weight for the order found by trace code, accepted only below WT. It sets
    ''' OPDateWT and B2CStockWT, then logs the entry and runs script 98026 only if the UPDATE
    ''' succeeds.
    ''' </summary>
    Public Function MakeB2CScanWeight(ByVal strMyB2CBarCode As String, _
                                 ByVal lWeight As Decimal, ByVal strPackage As String) As Boolean
        Dim rsExp As ADODB.Recordset
        Dim strMySQL As String = "Select B2CExpress.ExpressID,B2CExpress.B2CStatus from B2CExpress"

        strMySQL &= " Where B2CExpress.B2CTraceCode='" & Replace(strMyB2CBarCode, "'", "''") & "'"
        rsExp = New ADODB.Recordset

        G_objService.DB_GetRecordSet(rsExp, strMySQL, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly, -1)

        Dim lB2CStatus As Integer
        Dim lExpressID As Integer
        If rsExp.EOF = True Then
            strErrorMsg = "未找到此订单信息!"
            Return False
        End If
        lExpressID = G_objService.SB_MyVal(rsExp("ExpressID").Value)
        lB2CStatus = G_objService.SB_MyVal(rsExp("B2CStatus").Value)

        If lB2CStatus >= conB2CStatusWT Then
            strErrorMsg = "订单状态错误!(" & G_objService.CO_ConvertToString(AllConstants.enumB2CStatus, lB2CStatus) & ")"
            Return False
        End If
        Dim strSetPackage As String

        strSetPackage = ""
        ' The package code is stored in CartLocateCode only when it is exactly one character. Any
        ' other length leaves the column unchanged.
        If strPackage.Length = 1 Then
            strSetPackage = ",CartLocateCode='" & Replace(strPackage, "'", "''") & "'"
        End If
        strMySQL = "Update B2CExpress Set B2CStatus=" & conB2CStatusWT _
        & ",OPDateWT=GetDate(),B2CStockWT=" & lWeight & strSetPackage _
        & " Where ExpressID=" & lExpressID
        If G_objService.DB_ExecUpdateSQL(strMySQL, False) = True Then

            G_MakeLogB2C(G_objService, SysLogType.Log_B2C_Express, "订单称重成功!", lExpressID, -1, -1)

            SubExecScript(G_objService, 98026, lExpressID, SysConst.SysB2CStatus.conB2CStatusWT, -1)

            Return True
        Else
            ' On a failed UPDATE, the service's own error text is passed on to ErrorMessage.
            strErrorMsg = G_objService.ErrorMessage
            Return False
        End If

    End Function

    ''' <summary>
    ''' Outbound scan, keyed by B2CBarCode (the express number) rather than the trace code used by
    ''' inspection and weighing. It is accepted for any status below conB2CStatusOut, so weighing is
    ''' not required first.
    ''' </summary>
    Public Function MakeB2CScanOut(ByVal strMyB2CBarCode As String) As Boolean

        Dim rsExp As ADODB.Recordset
        Dim strMySQL As String = "Select B2CExpress.ExpressID,B2CExpress.B2CStatus from B2CExpress"

        strMySQL &= " Where (B2CExpress.B2CBarCode='" & Replace(strMyB2CBarCode, "'", "''") & "') "
        rsExp = New ADODB.Recordset

        G_objService.DB_GetRecordSet(rsExp, strMySQL, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly, -1)

        Dim lB2CStatus As Integer
        Dim lExpressID As Integer
        If rsExp.EOF = True Then
            strErrorMsg = "未找到此订单信息!"
            Return False
        End If
        lExpressID = G_objService.SB_MyVal(rsExp("ExpressID").Value)
        lB2CStatus = G_objService.SB_MyVal(rsExp("B2CStatus").Value)

        If lB2CStatus >= conB2CStatusOut Then
            strErrorMsg = "订单状态错误!(" & G_objService.CO_ConvertToString(AllConstants.enumB2CStatus, lB2CStatus) & ")"
            Return False
        End If
        strMySQL = "Update B2CExpress Set B2CStatus=" & conB2CStatusOut _
                    & " Where ExpressID=" & lExpressID
        ' Logging and script 98031 run only after the status UPDATE reports success; otherwise the
        ' service's error text is returned.
        If G_objService.DB_ExecUpdateSQL(strMySQL, False) = True Then

            G_MakeLogB2C(G_objService, SysLogType.Log_B2C_Express, "订单出库成功!", lExpressID, -1, -1)

            SubExecScript(G_objService, 98031, lExpressID, SysConst.SysB2CStatus.conB2CStatusOut, -1)

            Return True
        Else
            strErrorMsg = G_objService.ErrorMessage
            Return False
        End If

    End Function
End Class
