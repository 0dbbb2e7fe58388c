Imports CalvoBex
Imports TMSCar = Fennoza.AWTruckMain

Partial Public Class TMSTransCompany
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' Bill saved by this page; its new TrkCarBillID becomes lNewCarBillID, the target for moved
    ''' orders or loaded stock.
    ''' </summary>
    Public oTrkCarBill As TMSCar.TrkCarBill = New TMSCar.TrkCarBill()
    ''' <summary>
    ''' Used only by the stowage branch, which gives it the service inside each loop pass; the move
    ''' branch declares its own local of the same name instead.
    ''' </summary>
    Private oCarBill As TMSCar.TrkCarBill = New TMSCar.TrkCarBill()
    ''' <summary>
    ''' Records the first order step for the new bill right after it saves.
    ''' </summary>
    Public oOBLNode As New AWSvcMain.SvcOrderNode()
    ''' <summary>
    ''' Set from the query string on each load; a CarBillID above zero selects the move branch of
    ''' BtnSave_ServerClick, anything else the stowage branch.
    ''' </summary>
    Dim lMyCarBillID As Integer = -1
    Dim lMyCarBillType As Integer = 0
    Dim lMyCarBillOpType As Integer = 0


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Both objects need the service before BtnSave_ServerClick calls their SaveToDB.
        oTrkCarBill.SetService(G_objService)
        oOBLNode.SetService(G_objService)

        Dim lStatus As SysConst.SysObjStatusConstants

        lMyCarBillID = G_objService.SB_MyVal(Request("CarBillID"))
        lMyCarBillType = G_objService.SB_MyVal(Request("CarBillType"))
        lMyCarBillOpType = G_objService.SB_MyVal(Request("CaropType")) ''1 创建新草稿 =11，增加到已经发布0或者1

        ' Caption and tooltip are looked up as field captions, so the button text follows that
        ' caption table.
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)

    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        Dim lNewCarBillID As Integer
        Dim _err As String = ""
        SaveToObj()

        ' If the save fails, lNewCarBillID stays 0, so the move updates below are skipped and the
        ' stowage calls receive 0.
        If oTrkCarBill.SaveToDB() Then
            '创建
            oOBLNode.ClearData(False)
            ' Step 1 is flagged with the session's making person and the current time, then the
            ' new bill's status is changed to sent.
            oOBLNode.TrkCarBillID = oTrkCarBill.TrkCarBillID
            oOBLNode.OrderNode1Flag = 1
            oOBLNode.OrderNode1PersonNo = G_objService.LG_GetParaStr(SysConst.SessionPara.ePARA_MakingPerson)
            oOBLNode.OrderNode1Date = Now()
            oOBLNode.SaveToDB()
            oTrkCarBill.SubMakeCarBillStatusChg(oTrkCarBill.TrkCarBillID, SysConst.TMSCarBillStatus.eCarBillStatus_Sent, Now(), False)

            lNewCarBillID = G_objService.SB_MyVal(oTrkCarBill.TrkCarBillID)
        End If

        If lMyCarBillID > 0 Then

            Dim oCarBill As New TMSCar.TrkCarBill
            oCarBill.SetService(G_objService)
            If oCarBill.LoadFromDB(lMyCarBillID) Then

                Dim tsSQL As String = ""
                ' The order list is read before the update below repoints the rows to the new
                ' bill, because afterwards this query would find none.
                tsSQL = "select TrkTransBillID,OrderBillID  from TrkTransBill Where TrkCarBillID=" & lMyCarBillID
                Dim oDT As DataTable = Nothing
                oDT = G_objService.DB_ExecSelectSQLTable(tsSQL, False)
                If lNewCarBillID > 0 Then
                    G_objService.DB_ExecUpdateSQL("Update TrkTransBill set TrkCarBillID=" & lNewCarBillID & " Where TrkCarBillID=" & lMyCarBillID, False)
                    ' This overwrites the sent status just given to the new bill with 5.
                    G_objService.DB_ExecUpdateSQL("Update TrkCarBill set CarBillStatus=5 Where TrkCarBillID=" & lNewCarBillID, False)
                If oDT.Rows.Count > 0 Then
                    ' Each moved order gets a new TrkTransBill row and a log entry naming both
                    ' bills' flow numbers.
                    For i As Integer = 0 To oDT.Rows.Count - 1
                        Dim oTMSTransBill As New TMSCar.TrkTransBill()
                        oTMSTransBill.SetService(G_objService)
                        oTMSTransBill.OrderBillID = G_objService.SB_MyVal(oDT.Rows(i)("OrderBillID"))
                        oTMSTransBill.TrkCarBillID = lMyCarBillID
                        oTMSTransBill.MakingDate = Now()
                        oTMSTransBill.MakingPersonNo = G_objService.LG_GetParaStr(SysConst.SessionPara.ePARA_MakingPerson)
                        oTMSTransBill.SaveToDB()
                        oTrkCarBill.MakeG_MakeLogTMSOrderBill(G_objService, "订单从运单(" & oCarBill.CarBillFlowNo & ") 移动到下一个运单（" & oTrkCarBill.CarBillFlowNo & "）", G_objService.SB_MyVal(oDT.Rows(i)("OrderBillID")), lNewCarBillID, -1, -1)
                    Next
                End If
                ' Once the old bill has loaded and the new bill is saved, it is set to 200 whether
                ' or not any orders were found.
                G_objService.DB_ExecUpdateSQL("Update TrkCarBill Set CarBillStatus = 200 where TrkCarBillID=" & lMyCarBillID, False)
                End If
            End If
        Else
            Dim lStowageid As Integer = -1
            Dim lStockID As Integer = -1

            '------以下实现运输任务配载功能

            Dim iStatus As Integer = 1
            Dim i As Integer
            ' lKeyID is a comma list of IDs; dQty, when given, is a parallel comma list matched by
            ' position, so the second ID takes the second quantity.
            Dim dStockID As String = G_objService.SB_MyTrim(Request("lKeyID"))
            Dim dQty As String = G_objService.SB_MyTrim(Request("dQty"))
            ' With no quantities, whole stowage records are loaded; otherwise single stock items
            ' with their quantities.
            If dQty = "" Then

                For i = 1 To G_objService.SB_SeperateGetCount(dStockID, ",")
                    lStowageid = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(dStockID, i, ","))
                    oCarBill.SetService(G_objService)
                    If oCarBill.MakeStowageStock(lNewCarBillID, lStowageid, "") Then
                        oCarBill.MakeStatusStowage(lNewCarBillID)
                        ' iStatus starts at 1 and counts successes, so it equals the loop
                        ' variable's final value only when every ID succeeds.
                        iStatus = iStatus + 1
                    Else
                        _err = _err & "  " & lStowageid & oCarBill.ErrorMessage
                    End If
                Next
            Else
                For i = 1 To G_objService.SB_SeperateGetCount(dStockID, ",")
                    lStockID = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(dStockID, i, ","))
                    Dim itemQty As Double = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(dQty, i, ","))
                    oCarBill.SetService(G_objService)
                    If oCarBill.MakeStowageStockItem(lNewCarBillID, lStockID, "", -1, itemQty, -1) Then
                        oCarBill.MakeStatusStowage(lNewCarBillID)
                        iStatus = iStatus + 1
                    Else
                        _err = _err & "  " & lStockID & oCarBill.ErrorMessage
                    End If
                Next
            End If
            ' After For i = 1 To n, i is n + 1: with three IDs all loaded, i and iStatus are both
            ' 4, while one failure leaves iStatus at 3 and shows the error alert. An empty list
            ' leaves both at 1 and reports success.
            If i = iStatus Then
                Response.Write("<script>alert('配载完成');window.close();</script>")
            Else
                ' The error text is JavaScript-encoded so that quotes in the messages cannot break
                ' the script string.
                Response.Write("<script>alert('" & System.Web.HttpUtility.JavaScriptStringEncode(_err & " 配载失败") & "')</script>")
            End If

        End If

    End Sub
    Private Sub SaveToObj()
        oTrkCarBill.TruckCarrierNo = mtTruckCarrierNo.Value
    End Sub
End Class
