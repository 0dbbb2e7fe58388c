' Builds customs pre-entry detail rows from job order items. Make_PreCusItem_JOB creates one
' detail from one OMSLSOrderItem loaded by ID. CopyHBLCustoOmsl copies every order item reachable
' from a house bill into that bill's existing pre-entry bill, using one SQL join. Both share the
' current G_objService, passing it to each helper model through SetService before any load or
' save. They report failure through the ErrorMessage property, which only failure paths write.
Imports LanleTec
Imports CalvoBex
Imports CalvoBex.SysConst
Public Class SvcPreCusDetail
    Inherits LanleTec.SvcPreCusDetail '表SVCPRECUSDETAIL模型
    ''' <summary>
    ''' Holds the last failure text; these methods set it on failure paths and never clear it.
    ''' </summary>
    Private _ErrorMessage As String
    Public ReadOnly Property ErrorMessage As String
        Get
            Return Me._ErrorMessage
        End Get
    End Property
    '生成报关预录单明细
    Public Function Make_PreCusItem_JOB(ByVal lMyPreCusBillID As Integer, ByVal lMyOMSLSItemID As Integer) As SvcPreCusDetail
        Dim lReturn As SvcPreCusDetail = Nothing
        ' IDs below 1 are rejected before any database work, so 0 and negatives never reach
        ' LoadFromDB.
        If lMyPreCusBillID < 1 Then
            Me._ErrorMessage = "请指定预录单"
            Return lReturn
        End If
        If lMyOMSLSItemID < 1 Then
            Me._ErrorMessage = "请指定JOB单明细"
            Return lReturn
        End If
        Dim oOMSLSItem As New OMSLSOrderItem
        oOMSLSItem.SetService(Me.G_objService)
        If oOMSLSItem.LoadFromDB(lMyOMSLSItemID) = False Then
            '加载JOB单明细错误
            Me._ErrorMessage = "加载JOB单明细错误" & IIf(oOMSLSItem.ErrorMessage <> "", "," & oOMSLSItem.ErrorMessage, "")
            Return lReturn
        End If

        '写预录单物料明细
        lReturn = New SvcPreCusDetail
        lReturn.SetService(Me.G_objService)
        lReturn.PreCusBillID = lMyPreCusBillID
        lReturn.OMSLSOrderItemID = lMyOMSLSItemID
        ' Marks the detail as created from an order item, alongside the OMSLSOrderItemID stored
        ' above.
        lReturn.OMSLSOrderItemFlag = 1
        lReturn.MakingDate = Now
        lReturn.MakingPersonNo = Me.G_objService.LG_GetParaStr(101)
        lReturn.MaterialNo = oOMSLSItem.CargoNo
        lReturn.MaterialCode = oOMSLSItem.MatnrNo
        lReturn.MaterialNameC = oOMSLSItem.CargoName
        lReturn.MaterialNameE = oOMSLSItem.CargoNameE
        ' The Order* fields take the item's ordered figures, while Qty/GrossWT/Vol below take its
        ' Out* figures, so the two sets can differ.
        lReturn.OrderQty = oOMSLSItem.OrderQty
        lReturn.OrderGrossWT = oOMSLSItem.OrderWT
        lReturn.OrderNetWT = oOMSLSItem.OrderNetWT
        lReturn.OrderVol = oOMSLSItem.OrderVol
        lReturn.Qty = oOMSLSItem.OutQty
        lReturn.GrossWT = oOMSLSItem.OutWT
        lReturn.Vol = oOMSLSItem.OutVol
        lReturn.PackageNo = oOMSLSItem.PackageNo
        lReturn.UnitPrice = oOMSLSItem.UnitPrice
        lReturn.UnitType = oOMSLSItem.UnitType
        lReturn.Amount = oOMSLSItem.Amount '金额
        lReturn.TotalAmount = oOMSLSItem.TolAmount
        lReturn.CurrencyType = oOMSLSItem.CurrencyType
        lReturn.CountryOfOrigin = oOMSLSItem.OrgCountryNo
        lReturn.InvoiceCode = oOMSLSItem.InvoCode
        lReturn.AttDocument = oOMSLSItem.ShipmentNumber
        lReturn.FactoryPickUp = oOMSLSItem.DeliveryNumber
        lReturn.Note = oOMSLSItem.GRemarks
        ' On a failed save the half-built object is discarded and Nothing is returned, so callers
        ' test the result for Nothing.
        If lReturn.SaveToDB() = False Then
            Me._ErrorMessage = "生成明细失败" & IIf(lReturn.ErrorMessage <> "", "," & lReturn.ErrorMessage, "")
            lReturn = Nothing
        End If
        Return lReturn
    End Function

    ''' <summary>
    ''' Negative IDs return False without setting ErrorMessage; 0 passes this check.
    ''' </summary>
    Public Function CopyHBLCustoOmsl(ByVal lhbillid As Integer) As Boolean
        If lhbillid < 0 Then
            Return False
        End If
        Dim otbHBDetail As System.Data.DataTable
        Dim osvchbill As New SvcHBill
        Dim oPreCusBillMaster As New SvcPreCusBill
        Dim oPreCusBillDetail As New SvcPreCusDetail
        oPreCusBillDetail.SetService(Me.G_objService)
        oPreCusBillMaster.SetService(Me.G_objService)
        osvchbill.SetService(Me.G_objService)
        '查找一票

        oPreCusBillMaster.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Saved
        Dim lCount As Integer
        ' Joins item to order to house bill, so it finds every item of the order linked to house
        ' bill lhbillid; none found means the "no data" branch below.
        Dim strSQL = "SELECT OMSLSORDERITEM.MatnrNo,OMSLSORDERITEM.CargoNo,OMSLSORDERITEM.OrderQty,OMSLSORDERITEM.PackageNo,OMSLSORDERITEM.OrderNetWT,OMSLSORDERITEM.Amount,OMSLSORDERITEM.CurrencyType,OMSLSORDERITEM.OrgCountryNo,OMSLSORDERITEM.UnitType,OMSLSORDERITEM.InvoCode,OMSLSORDERITEM.ShipmentNumber,OMSLSORDERITEM.DeliveryNumber,OMSLSORDERITEM.CargoNameE,OMSLSORDERITEM.CargoName,OMSLSORDERITEM.UnitPrice" &
        " FROM OMSLSORDERITEM " &
        " INNER  JOIN OMSLSORDER ON OMSLSORDERITEM.OMSLSORDERID=OMSLSORDER.OMSLSORDERID" &
        " INNER JOIN SVCHBILL ON  SVCHBILL.OMSLSORDERID=OMSLSORDER.OMSLSORDERID " &
        " WHERE  SVCHBILL.HBILLID=" & lhbillid

        otbHBDetail = Me.G_objService.DB_ExecSelectSQLTable(strSQL, False)
        If otbHBDetail.Rows.Count > 0 Then
            Dim strSql1, strPreCusBill As String
            Dim otb As System.Data.DataTable
            If osvchbill.LoadFromDB(lhbillid) = True Then
                ' Only an existing pre-entry bill for this house bill is used; none is created
                ' here.
                strSql1 = "select PreCusBillID from SVCPRECUSBILL,SvcHBill where SVCPRECUSBILL.HBILLID=svchbill.HBillID and SVCPRECUSBILL.HBILLID=" & lhbillid
                otb = Me.G_objService.DB_ExecSelectSQLTable(strSql1, False)
                Dim Precusbillid As Integer = -1
                If otb.Rows.Count > 0 Then
                    ' With several matching pre-entry bills, only the first row returned is taken.
                    Precusbillid = Val(otb.Rows(0)("PreCusBillID"))
                Else
                    Me._ErrorMessage = "无预录单，请先新建预录单，再同步物料明细！"
                    Return False
                End If
                If oPreCusBillMaster.LoadFromDB(Precusbillid) = True Then
                    Dim errorCount As Integer = 0
                    ' Each row overwrites the listed fields on the single oPreCusBillDetail object
                    ' and then saves it, tagged with the master's PreCusBillID.
                    For i = 0 To otbHBDetail.Rows.Count - 1

                        oPreCusBillDetail.MaterialNo = Me.G_objService.SB_MyTrim(otbHBDetail.Rows(i)("CargoNo"))
                        oPreCusBillDetail.MaterialCode = Me.G_objService.SB_MyTrim(otbHBDetail.Rows(i)("MatnrNo"))
                        oPreCusBillDetail.OrderQty = Val(otbHBDetail.Rows(i)("OrderQty"))
                        oPreCusBillDetail.PackageNo = Me.G_objService.SB_MyTrim(otbHBDetail.Rows(i)("PackageNo"))
                        oPreCusBillDetail.OrderNetWT = Me.G_objService.SB_MyVal(otbHBDetail.Rows(i)("OrderNetWT"))
                        oPreCusBillDetail.Amount = Me.G_objService.SB_MyVal(otbHBDetail.Rows(i)("Amount"))
                        oPreCusBillDetail.CurrencyType = Me.G_objService.SB_MyVal(otbHBDetail.Rows(i)("CurrencyType"))
                        oPreCusBillDetail.CountryOfOrigin = Me.G_objService.SB_MyVal(otbHBDetail.Rows(i)("OrgCountryNo"))
                        oPreCusBillDetail.UnitType = Me.G_objService.SB_MyVal(otbHBDetail.Rows(i)("UnitType"))
                        oPreCusBillDetail.InvoiceCode = Me.G_objService.SB_MyTrim(otbHBDetail.Rows(i)("InvoCode"))
                        oPreCusBillDetail.AttDocument = Me.G_objService.SB_MyTrim(otbHBDetail.Rows(i)("ShipmentNumber"))
                        oPreCusBillDetail.FactoryPickUp = Me.G_objService.SB_MyTrim(otbHBDetail.Rows(i)("DeliveryNumber"))
                        oPreCusBillDetail.MaterialNameE = Me.G_objService.SB_MyTrim(otbHBDetail.Rows(i)("CargoNameE"))
                        oPreCusBillDetail.MaterialNameC = Me.G_objService.SB_MyTrim(otbHBDetail.Rows(i)("CargoName"))
                        oPreCusBillDetail.UnitPrice = Me.G_objService.SB_MyTrim(otbHBDetail.Rows(i)("UnitPrice"))
                        oPreCusBillDetail.PreCusBillID = oPreCusBillMaster.PreCusBillID
                        If Not oPreCusBillDetail.SaveToDB() Then
                            errorCount = errorCount + 1
                        End If
                    Next
                    ' Failures are counted, yet the method still returns True; callers see failed
                    ' saves only through ErrorMessage, which takes the detail's message after its
                    ' last save.
                    If errorCount > 0 Then
                        Me._ErrorMessage = oPreCusBillDetail.ErrorMessage
                    End If
                End If
            End If
        Else
            ' Reached when the join returns no rows, before the house bill or pre-entry bill is
            ' loaded.
            Me._ErrorMessage = "预录单物料明细无数据！"
            Return False
        End If
        Return True

    End Function

End Class
