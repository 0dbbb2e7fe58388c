Option Strict Off
Option Explicit On

Imports Fennoza.CalvoBex.SysConst
Imports ADODB


Public Class TrkTransBill
    Inherits AWTruckBase.TrkTransBill

    ''' <summary>
    ''' For a new object whose TransBillFlowNo is empty, a number is generated before the base save;
    ''' an existing number is kept. The result is exactly what the base SaveToDB returns.
    ''' </summary>
    Public Overloads Function SaveToDB() As Boolean
        If ObjStatus = SysObjStatusConstants.System_Obj_Add Then
            If TransBillFlowNo.Length = 0 Then
                TransBillFlowNo = G_objService.FL_GenerateFlowNo(1302, "")
            End If
        End If
        If MyBase.SaveToDB() Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Blocks deletion when the joined car bill's CarBillStatus is 35 or more (for example 40 is
    ''' rejected and 30 proceeds). If no car bill joins, the query returns no rows and Delete runs
    ''' unchecked.
    ''' </summary>
    Public Function SubJudge(ByVal lMyTrkTransBillID As Integer) As Boolean
        Dim sSql As String = "select TrkCarBill.CarBillStatus from TrkCarBill"
        sSql &= " inner join TrkTransBill on TrkCarBill.TrkCarBillID=TrkTransBill.TrkCarBillID"
        sSql &= " where TrkTransBill.TrkTransBillID =" & lMyTrkTransBillID
        Dim dttCheck As DataTable
        dttCheck = G_objService.DB_ExecSelectSQLTable(sSql, False)
        If dttCheck.Rows.Count > 0 AndAlso G_objService.SB_MyVal(dttCheck.Rows(0)("CarBillStatus")) >= 35 Then
            ErrorMessage = "已经装货完成，不可删除!"
            Return False
        End If
        Return Delete(lMyTrkTransBillID)
    End Function

    ''' <summary>
    ''' Returns True only after the item deletes and the base delete succeed. Before deleting,
    ''' TrkCarBillID and OrderBillID are copied into locals from the fields that LoadFromDB filled
    ''' in, so the follow-up updates target this bill's links.
    ''' </summary>
    Public Function Delete(ByVal lMyTrkTransBillID As Integer) As Boolean

        Dim sSql As String = ""

        Dim dttCarbill As DataTable = Nothing
        Dim iCarBillID As Integer
        Dim iMyOrderBillID As Integer

        sSql = ""
        sSql &= vbCrLf & "Select"
        sSql &= vbCrLf & "	TrkCarBill.TrkCarBillID"
        sSql &= vbCrLf & "From "
        sSql &= vbCrLf & "	TrkTransBill Inner Join TrkCarBill On TrkTransBill.TrkCarBillID = TrkCarBill.TrkCarBillID"
        sSql &= vbCrLf & "Where "
        sSql &= vbCrLf & "	TrkTransBill.TrkTransBillID=" & lMyTrkTransBillID
        sSql &= vbCrLf & "	And CarAirSeaType=1"
        sSql &= vbCrLf & "	And CarBillCode<>''"
        ' Any joined car bill row with CarAirSeaType 1 and a non-empty CarBillCode stops the
        ' delete before anything is removed.
        dttCarbill = G_objService.DB_ExecSelectSQLTable(sSql, False)
        If dttCarbill.Rows.Count > 0 Then
            ErrorMessage = "运单已推送至华达，前先弃审运单！！"
            Return False
        End If

        If LoadFromDB(lMyTrkTransBillID) Then
            Dim sSqlItems As String = "Select TrkTransItemID,TransArriQty From TrkTransItem Where (TrkTransBillID=" & lMyTrkTransBillID & ")"
            Dim tDtiItems As New Recordset
            tDtiItems = G_objService.DB_ExecSelectSQL(sSqlItems, False)
            If Not tDtiItems.EOF Then
                ' One TrkTransItem instance is reused for every row. The first failed item delete
                ' closes the recordset and returns False with that item's message, and items
                ' deleted before it are not restored here.
                Dim tItem As New TrkTransItem
                tItem.SetService(G_objService)
                While Not tDtiItems.EOF
                    If Not tItem.Delete(G_objService.SB_MyVal(tDtiItems.Fields("TrkTransItemID").Value)) Then
                        ErrorMessage = "删除TransItem错误!  " & tItem.ErrorMessage
                        tDtiItems.Close()
                        Return False
                    End If

                    tDtiItems.MoveNext()
                End While
            End If
            tDtiItems.Close()
            iCarBillID = TrkCarBillID
            iMyOrderBillID = OrderBillID
            If MyBase.Delete(lMyTrkTransBillID) Then
                ' Totals are recalculated for any car bill id of 1 or more.
                If iCarBillID >= 1 Then
                    Dim objCarBill As New TrkCarBill
                    objCarBill.SetService(G_objService)
                    objCarBill.MakeTotal(iCarBillID)
                End If
                ' Once no transport bill still points at the car bill, its CarBillStatus is set
                ' back to 0.
                Dim sSqlItems2 As String = "select TrkTransBillID from TrkTransBill where TrkCarBillID=" & iCarBillID
                Dim dttCK As DataTable = Nothing
                dttCK = G_objService.DB_ExecSelectSQLTable(sSqlItems2, False)
                If dttCK.Rows.Count = 0 Then
                    G_objService.DB_ExecUpdateSQL("update TrkCarBill set CarBillStatus=0 where TrkCarBillID=" & iCarBillID, False)
                End If
                ' The order bill's StatusOrderBillType is set to 5 whatever this update returns,
                ' so Delete still returns True.
                G_objService.DB_ExecUpdateSQL("UpDate SvcOrderBill Set StatusOrderBillType=5 Where OrderBillID=" & iMyOrderBillID, False)
                Return True
            End If
        Else
            Return False
        End If
        ' Reached when the base delete returns False.
        Return False
    End Function

    '统计本单：运输货物的件重体合计写入本单，再统计所在运单
    Public Sub MakeTotal(ByVal lMyTrkTransBillID As Integer)
        ' Ids below 1 are ignored, so nothing is queried or updated.
        If lMyTrkTransBillID < 1 Then
            Exit Sub
        End If
        ' A separate instance is loaded so this object's own fields are left alone; if the bill is
        ' not found, nothing is updated.
        Dim objTransBill As New TrkTransBill
        objTransBill.SetService(G_objService)
        If objTransBill.LoadFromDB(lMyTrkTransBillID) Then
            Dim sSql As String = "Update TrkTransBill Set "
            ' ISNULL turns an empty item set into 0: a bill with no TrkTransItem rows gets 0 in
            ' all six totals instead of NULL.
            sSql &= "TransBillQty=(Select ISNULL(SUM(TransItemQty),0) From TrkTransItem Where TrkTransItem.TrkTransBillID=" & lMyTrkTransBillID & "),"
            sSql &= "TransBillWT=(Select ISNULL(SUM(TransItemWT),0) From TrkTransItem Where TrkTransItem.TrkTransBillID=" & lMyTrkTransBillID & "),"
            sSql &= "TransBillVol=(Select ISNULL(SUM(TransItemVol),0) From TrkTransItem Where TrkTransItem.TrkTransBillID=" & lMyTrkTransBillID & "),"
            sSql &= "TransBillArriQty=(Select ISNULL(SUM(TransArriQty),0) From TrkTransItem Where TrkTransItem.TrkTransBillID=" & lMyTrkTransBillID & "),"
            sSql &= "TransBillArriWT=(Select ISNULL(SUM(TransArriWT),0) From TrkTransItem Where TrkTransItem.TrkTransBillID=" & lMyTrkTransBillID & "),"
            sSql &= "TransBillArriVol=(Select ISNULL(SUM(TransArriVol),0) From TrkTransItem Where TrkTransItem.TrkTransBillID=" & lMyTrkTransBillID & ")"
            sSql &= " Where TrkTransBillID=" & lMyTrkTransBillID
            G_objService.DB_ExecUpdateSQL(sSql, False)
            ' The car bill totals are recalculated only when the bill is linked to a car bill id
            ' above 0.
            If objTransBill.TrkCarBillID > 0 Then
                Dim objCarBill As New TrkCarBill
                objCarBill.SetService(G_objService)
                objCarBill.MakeTotal(objTransBill.TrkCarBillID)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Allowed only while TransBillStatus is below 1. It sets the status to 1 and TransDepartDate
    ''' to the service's current time. On success it writes a log entry; on failure it copies the
    ''' service's ErrorMessage.
    ''' </summary>
    Public Function MakeDepart(ByVal lMyTrkTransBillID As Integer) As Boolean

        If LoadFromDB(lMyTrkTransBillID) Then
            Dim bolValue As Boolean
            Dim sSql As String
            If TransBillStatus >= 1 Then
                ErrorMessage = "当前状态错误!"
                Return False
            End If

            sSql = "Update TrkTransBill Set TransBillStatus=" & 1 & ",TransDepartDate='" & G_objService.SB_GetTimeNow() & "' Where TrkTransBillID=" & lMyTrkTransBillID
            bolValue = G_objService.DB_ExecUpdateSQL(sSql, False)
            If bolValue = True Then
                G_MakeLogTMS(G_objService, modSysLog.SysLogType.Log_TMS_OrderBill, "订单运输发车!", OrderBillID, TrkCarBillID, -1, TrkTransBillID)
                Return True
            Else
                ErrorMessage = G_objService.ErrorMessage
                Return False
            End If
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Reverses MakeDepart, but only when TransBillStatus is exactly 1. Status 0 or 2, for example,
    ''' is rejected. It then resets the status to 0 and TransDepartDate to '1900-01-01', logging on
    ''' success.
    ''' </summary>
    Public Function MakeDepartCancel(ByVal lMyTrkTransBillID As Integer) As Boolean

        If LoadFromDB(lMyTrkTransBillID) Then
            Dim bolValue As Boolean
            Dim sSql As String
            If Not TransBillStatus = 1 Then
                ErrorMessage = "当前状态错误!"
                Return False
            End If

            sSql = "Update TrkTransBill Set TransBillStatus=" & 0 & ",TransDepartDate='1900-01-01' Where TrkTransBillID=" & lMyTrkTransBillID
            bolValue = G_objService.DB_ExecUpdateSQL(sSql, False)
            If bolValue = True Then
                G_MakeLogTMS(G_objService, modSysLog.SysLogType.Log_TMS_OrderBill, "订单运输取消发车!", OrderBillID, TrkCarBillID, -1, TrkTransBillID)
                Return True
            Else
                ErrorMessage = G_objService.ErrorMessage
                Return False
            End If
        Else
            Return False
        End If
    End Function

End Class
