' Builds and removes customs-declaration detail rows from order items. GetcusItem copies into new
' detail records either every item of the order behind the declaration's split bill or one chosen
' item, and marks each copied item with ISCusflag=1. deitem reverses this by clearing the flag and
' deleting the detail. The instance itself is reused as the record being written, so before each
' copy is saved it is cleared and reset to new. Failures return False with text in ErrorMessage.
Imports LanleTec
Imports CalvoBex

Public Class SvcCusDetail
    Inherits LanleTec.SvcCusDetail
    ''' <summary>
    ''' Set only on failure and not cleared by a later success.
    ''' </summary>
    Private strErrorMsg As String
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

#Region "添加CUS明细"
    ''' <summary>
    ''' ltype 0 copies all items of the order, and any other value copies only omsitemID. Both the
    ''' declaration and its split bill must load, and the split bill is found through the
    ''' declaration's HBillID.
    ''' </summary>
    Public Function GetcusItem(ByVal cusID As Integer, ByVal omsitemID As Integer, ByVal ltype As Integer) As Boolean
        Dim obj As New SvcCusbill
        '增加报关分单体
        Dim objcb As New SvcCBPartBill
        Dim obji As New OMSLSOrderItem
        ' All four objects are bound to the global service before any load.
        Me.SetService(G_objService)
        obji.SetService(G_objService)
        objcb.SetService(G_objService)
        obj.SetService(G_objService)
        If obj.LoadFromDB(cusID) = False Then
            strErrorMsg = "报关单错误！"
            Return False
        End If
        If objcb.LoadFromDB(obj.HBillID) = False Then
            strErrorMsg = "没有相应的分单！"
            Return False
        End If
        Dim ico As Integer = 0
        If ltype = 0 Then
            Dim dtrel As DataTable
            ' Items come from the order referenced by the split bill's house bill; omsitemID is
            ' ignored in this branch.
            dtrel = G_objService.DB_ExecSelectSQLTable("select omslsorderItemID from omslsorderItem where omslsorderID=" & CStr(objcb.Obj_HBill.OMSLSOrderID), False)
            ' An order with no items skips the loop and returns True with nothing added.
            If dtrel.Rows.Count > 0 Then
                For i As Integer = 0 To dtrel.Rows.Count - 1
                    ' A failed item load returns at once, and rows saved in earlier passes stay
                    ' saved.
                    If obji.LoadFromDB(G_objService.SB_MyVal(dtrel.Rows(i)("omslsorderItemID"))) = False Then
                        strErrorMsg = "保存数据错误！"
                        Return False
                    End If
                    ' Clearing the instance and marking it new makes each SaveToDB insert a fresh
                    ' row instead of updating the row saved in the previous pass.
                    Me.ClearData(False)
                    Me.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
                    Me.CusBillID = cusID
                    Me.OMSOrderItemID = G_objService.SB_MyVal(dtrel.Rows(i)("omslsorderItemID"))
                    Me.Amount = obji.Amount
                    Me.Batch = obji.Batch
                    Me.CargoName = obji.CargoName
                    Me.CargoNameE = obji.CargoNameE
                    Me.CargoNo = obji.CargoNo
                    Me.CurrencyType = obji.CurrencyType
                    Me.DNSNNo = obji.DNSNNo
                    Me.ExpiryDate = obji.ExpiryDate
                    Me.GRemarks = obji.GRemarks
                    Me.HSCODE = obji.HSCODE
                    Me.MakingDate = Now
                    Me.MakingPersonNo = G_objService.LG_GetParaStr(101)
                    Me.MatnrNo = obji.MatnrNo
                    Me.NoTransQty = obji.NoTransQty
                    Me.OrderNetWT = obji.OrderNetWT
                    Me.OrderQty = obji.OrderQty
                    Me.OrderVol = obji.OrderVol
                    Me.OrgCountryNo = obji.OrgCountryNo
                    Me.OrderWT = obji.OrderWT
                    Me.OutQty = obji.OutQty
                    Me.OutVol = obji.OutVol
                    Me.PerTotalAmount = obji.PerTotalAmount
                    Me.PerUnitPrice = obji.PerUnitPrice
                    Me.POSONo = obji.POSONo
                    Me.ProductionDate = obji.ProductionDate
                    Me.RalQty = obji.RalQty
                    Me.RalUnitPrice = obji.RalUnitPrice
                    Me.ShippedQty = obji.ShippedQty
                    Me.UnitPrice = obji.UnitPrice
                    Me.UnitType = obji.UnitType
                    Me.UNMark = obji.UNMark
                    Me.UNo = obji.UNo
                    Me.PackageNo = obji.PackageNo
                    Me.classNo = obji.classNo
                    ' A failed save counts once and stops the loop; a failed flag update also
                    ' counts once, but the loop goes on.
                    If Me.SaveToDB() = False Then
                        ico += 1
                        Exit For
                    End If
                    Dim blr As Boolean
                    blr = G_objService.DB_ExecUpdateSQL("update OmslsOrderItem set ISCusflag=1 where omslsorderItemID=" & G_objService.SB_MyVal(dtrel.Rows(i)("omslsorderItemID")), False)
                    If blr = False Then
                        ico += 1
                    End If
                Next
                ' Any failure is reported as a partial result, and rows already inserted and flags
                ' already set are not rolled back. Example: 5 items with the third save failing
                ' leaves 2 detail rows and ico = 1.
                If ico > 0 And ico <= dtrel.Rows.Count Then
                    strErrorMsg = "部分数据未添加成功！"
                    Return False
                End If
            End If
        Else
            ' Single-item branch: the same copy is made for one item, and each failure is reported
            ' on its own.
            If obji.LoadFromDB(omsitemID) = False Then
                strErrorMsg = "保存数据错误！"
                Return False
            End If
            Me.ClearData(False)
            Me.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
            Me.CusBillID = cusID
            Me.OMSOrderItemID = obji.OMSOrderItemID
            Me.Amount = obji.Amount
            Me.Batch = obji.Batch
            Me.CargoName = obji.CargoName
            Me.CargoNameE = obji.CargoNameE
            Me.CargoNo = obji.CargoNo
            Me.CurrencyType = obji.CurrencyType
            Me.DNSNNo = obji.DNSNNo
            Me.ExpiryDate = obji.ExpiryDate
            Me.GRemarks = obji.GRemarks
            Me.HSCODE = obji.HSCODE
            Me.MakingDate = Now
            Me.MakingPersonNo = G_objService.LG_GetParaStr(101)
            Me.MatnrNo = obji.MatnrNo
            Me.NoTransQty = obji.NoTransQty
            Me.OrderNetWT = obji.OrderNetWT
            Me.OrderQty = obji.NoTransQty
            Me.OrderVol = obji.OrderVol
            Me.OrgCountryNo = obji.OrgCountryNo
            Me.OrderWT = obji.OrderWT
            Me.OutQty = obji.OutQty
            Me.OutVol = obji.OutVol
            Me.PerTotalAmount = obji.PerTotalAmount
            Me.PerUnitPrice = obji.PerUnitPrice
            Me.POSONo = obji.POSONo
            Me.ProductionDate = obji.ProductionDate
            Me.RalQty = obji.RalQty
            Me.RalUnitPrice = obji.RalUnitPrice
            Me.ShippedQty = obji.ShippedQty
            Me.UnitPrice = obji.UnitPrice
            Me.UnitType = obji.UnitType
            Me.UNMark = obji.UNMark
            Me.UNo = obji.UNo
            Me.PackageNo = obji.PackageNo
            Me.classNo = obji.classNo
            If Me.SaveToDB() = False Then
                strErrorMsg = "保存失败！"
                Return False
            End If
            Dim blr As Boolean
            ' The flag update runs only after the detail row is saved, so if the update fails the
            ' saved row remains.
            blr = G_objService.DB_ExecUpdateSQL("update OmslsOrderItem set ISCusflag=1 where omslsorderItemID=" & omsitemID, False)
            If blr = False Then
                strErrorMsg = "修改物料保存失败！"
                Return False
            End If
        End If

        Return True
    End Function
#End Region

#Region "移除CUSDETAIL"
    Public Function deitem(ByVal cusdeaID As Integer) As Boolean
        ' The detail is loaded first to find out which order item it came from.
        If Me.LoadFromDB(cusdeaID) = False Then
            strErrorMsg = "检验明细失败！"
            Return False
        End If
        Dim blr As Boolean
        ' The flag is reset before the delete; if the delete then fails, False is returned with
        ' the flag already at 0.
        blr = G_objService.DB_ExecUpdateSQL("update OmslsOrderItem set ISCusflag=0 where omslsorderItemID=" & Me.OMSOrderItemID, False)
        If blr = False Then
            strErrorMsg = "移除物料保存失败！"
            Return False
        End If
        blr = Me.Delete(cusdeaID)
        If blr = False Then
            strErrorMsg = "删除报关明细失败,请检查！"
            Return False
        End If
        Return True
    End Function
#End Region

End Class
