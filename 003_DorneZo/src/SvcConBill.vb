' Extends the library container bill with packing logic: house-bill cargo (pieces, weight, volume)
' is packed into a container as detail rows, and the container's totals and status are recomputed
' from those rows. GetTodoPWV works out what a house bill still has unpacked, and AddFullTodo and
' AddDetail check against it and insert a detail. AddDetail and DelDetail both end by calling
' CountDetailToContainer, which loads the bill into this instance and writes the new sums back.
' DelConBill removes a container only when none of its checks block it. Failures return False and
' leave text in ErrorMessage.
Imports LanleTec
Imports CalvoBex


Partial Public Class SvcConBill
    Inherits LanleTec.SvcConBill

    ''' <summary>
    ''' Holds the text of the most recent failure; nothing here clears it on success, so read it
    ''' only after a False result.
    ''' </summary>
    Private strErrorMsg As String
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    ''' <summary>
    '''  基于H_Bill装箱
    ''' </summary>
    ''' <param name="lConBill"></param>
    ''' <param name="lHBill"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function AddFullTodo(lConBill As Integer, lHBill As Integer) As String
        ' Packs everything the house bill still has left: the remaining pieces, weight and volume
        ' become the detail amounts, and type 1 makes AddDetail skip its over-limit check.
        ' Example: 100 pre-booked pieces with 80 already packed gives a detail of 20. If the house
        ' bill is not found, the amounts stay 0.
        Dim tQty As Decimal, tVwt As Decimal, tVol As Decimal
        GetTodoPWV(lHBill, tQty, tVwt, tVol)
        G_objService.Sys_WriteDebug("AddFullTodo", "tQty=" & tQty.ToString() & ";tWt=" & tVwt.ToString() & ";tVol=" & tVol.ToString() & ";")
        Return AddDetail(lConBill, lHBill, 1, CType(tQty, Integer), tVwt, tVol, "", "")
    End Function

    ''' <summary>
    '''  装箱明细
    ''' </summary>
    ''' <param name="lConBill"></param>
    ''' <param name="lHBill"></param>
    ''' <param name="lType"></param>
    ''' <param name="pic"></param>
    ''' <param name="wt"></param>
    ''' <param name="vol"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function AddDetail(lConBill As Integer, lHBill As Integer, lType As Integer, pic As Integer, wt As Decimal, vol As Decimal, hscode As String, goodsname As String) As String
        '1.需要判断：如果是基于分单件重体直接装箱，需要判断是否超过可装的总数，再分单再装箱时不需要判断
        Dim tQty As Decimal, tVwt As Decimal, tVol As Decimal
        ' Remaining capacity is read first, so the check below compares against what is left after
        ' every existing detail of this house bill, in any container.
        GetTodoPWV(lHBill, tQty, tVwt, tVol)
        ' Only type 0 (direct packing) is limited, and any one of the three amounts over its
        ' remainder rejects it. Example: with 20 pieces left, pic 25 fails even when weight and
        ' volume fit.
        If (pic > tQty Or wt > tVwt Or vol > tVol) And lType = 0 Then
            strErrorMsg = "待装箱件重体超过可装箱件重体"
            Return False
        End If
        ' The detail is saved before the totals are recomputed, so the recount includes it.
        Dim objSvcConDetail As New SvcConDetail
        objSvcConDetail.SetService(G_objService)
        objSvcConDetail.ConBillID = lConBill
        objSvcConDetail.HBillID = lHBill
        objSvcConDetail.ConQty = pic
        objSvcConDetail.ConWt = wt
        objSvcConDetail.ConVol = vol
        objSvcConDetail.HSCode = hscode
        objSvcConDetail.CargoNameC = goodsname

        If objSvcConDetail.SaveToDB() = False Then
            strErrorMsg = "添加装箱明细失败！"
            Return False
        End If

        '2.计算箱子信息
        CountDetailToContainer(lConBill)

        Return True
    End Function

    ''' <summary>
    '''  删除装箱明细
    ''' </summary>
    ''' <param name="lConDetail"></param>
    ''' <param name="lConBill"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DelDetail(lConDetail As Integer, lConBill As Integer) As String
        Dim strSQL As String
        ' The delete is keyed by detail ID alone; lConBill only tells the recount which container
        ' to total afterwards.
        strSQL = "delete from SvcConDetail where ConDetailID=" & lConDetail.ToString()
        If G_objService.DB_ExecUpdateSQL(strSQL, False) = False Then
            strErrorMsg = "移除装箱明细失败!"
            Return False
        End If
        '2.计算箱子信息
        CountDetailToContainer(lConBill)

        Return True
    End Function

    ''' <summary>
    '''  分单可装数(件重体)
    ''' </summary>
    ''' <param name="lHBill"></param>
    ''' <param name="p"></param>
    ''' <param name="w"></param>
    ''' <param name="v"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetTodoPWV(lHBill As Integer, ByRef p As Integer, ByRef w As Decimal, ByRef v As Decimal) As String
        ' Computes remaining = pre-booked minus the sum of packed details for one house bill. The
        ' left join with IsNull keeps a house bill that has no details, so its remainders equal
        ' PreQty, PreWT and PreVol. Grouping by the three pre-booked columns gives one row per
        ' house bill.
        Dim strSQL As String
        strSQL = ""
        strSQL = "select SvcHBill.PreQty-IsNull(SUM(SvcConDetail.ConQty),0) as tQty,"
        strSQL = strSQL & " SvcHBill.PreWT-IsNull(SUM(SvcConDetail.ConWt),0) as tWt,"
        strSQL = strSQL & " SvcHBill.PreVol-IsNull(SUM(SvcConDetail.ConVol),0) as tVol  "
        strSQL = strSQL & "  from SvcHBill "
        strSQL = strSQL & "  left join SvcConDetail on SvcConDetail.HBillID=SvcHBill.HBillID"
        strSQL = strSQL & "  where SvcHBill.HBillID=" & lHBill.ToString()
        strSQL = strSQL & "  group by SvcHBill.PreQty, SvcHBill.PreWT, SvcHBill.PreVol"

        Dim dtResult As DataTable
        dtResult = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        ' No row means the house bill does not exist; the ByRef outputs keep the values the caller
        ' passed in, and False is returned.
        If dtResult.Rows.Count > 0 Then
            Dim rsData As DataRow
            rsData = dtResult.Rows(0)
            ' Negative remainders, which come from packing more than was pre-booked, are clamped
            ' to 0. Example: PreWT 500 with 520 packed gives w = 0, not -20.
            p = IIf(G_objService.SB_MyVal(rsData("tQty")) < 0, 0, G_objService.SB_MyVal(rsData("tQty")))
            w = IIf(G_objService.SB_MyVal(rsData("tWt")) < 0, 0, G_objService.SB_MyVal(rsData("tWt")))
            v = IIf(G_objService.SB_MyVal(rsData("tVol")) < 0, 0, G_objService.SB_MyVal(rsData("tVol")))
        Else
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    '''  计算箱子信息(传入键值)
    ''' </summary>
    ''' <param name="lConBill"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CountDetailToContainer(ByVal lConBill) As String
        ' Loads the container into this instance, replacing its current state, before recounting;
        ' the untyped parameter is converted with CInt.
        If LoadFromDB(CInt(lConBill)) = False Then
            strErrorMsg = "箱子信息加载出错!"
            Return False
        End If
        Return CountDetailToContainer()
    End Function

    ''' <summary>
    '''  计算箱子信息
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CountDetailToContainer() As String
        ' Requires that a container has been loaded into this instance.
        If Me.ConBillID < 0 Then
            strErrorMsg = "箱子信息加载出错!"
            Return False
        End If

        Dim strSQL As String
        ' An aggregate with no GROUP BY returns one row even when the container has no details;
        ' the sums in that row are then null.
        strSQL = "select SUM(SvcConDetail.ConQty) as TotalQty, SUM(SvcConDetail.ConWt) as TotalWt, SUM(SvcConDetail.ConVol) as TotalVol from SvcConBill, SvcConDetail where SvcConBill.ConBillID=SvcConDetail.ConBillID and SvcConBill.ConBillID=" & Me.ConBillID.ToString()
        Dim dtResult As DataTable
        dtResult = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        If dtResult.Rows.Count > 0 Then
            Dim rs As DataRow = dtResult.Rows(0)
            Me.TotalQty = CInt(G_objService.SB_MyVal(rs("TotalQty")))
            Me.TotalWt = G_objService.SB_MyVal(rs("TotalWt"))
            Me.TotalVol = G_objService.SB_MyVal(rs("TotalVol"))
            ' Status is 1 when any total is positive, otherwise 0. Example: totals 0, 0, 0 give
            ' status 0, while 5 pieces with weight 0 and volume 0 still give 1.
            If Me.TotalQty > 0 Or Me.TotalWt > 0 Or Me.TotalVol > 0 Then
                Me.ConBillStatus = 1
            Else
                Me.ConBillStatus = 0
            End If
            Me.SaveToDB()
        End If
        Return True
    End Function

    ''' <summary>
    '''  取得箱子自重
    ''' </summary>
    ''' <param name="conType"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetConWT(ByVal conType As String) As Decimal
        Dim strSQL As String
        ' Looks up the tare weight for a container type code, doubling single quotes so the code
        ' can sit inside the SQL literal.
        strSQL = "select ConWeight from MTContainerType where ContainerTypeNo='" & Replace(conType, "'", "''") & "'"
        Dim dtResult As DataTable
        dtResult = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        If dtResult.Rows.Count > 0 Then
            Dim drRow As DataRow = dtResult.Rows(0)
            Return G_objService.SB_MyVal(drRow("ConWeight"))
        End If
        ' An unknown container type gives 0.
        Return 0
    End Function

    ''' <summary>
    ''' 删除箱子
    ''' </summary>
    ''' <param name="lKey">箱子ID</param>
    ''' <param name="lFrmType">0:主单新增(不能删除)；1子单新增</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DelConBill(ByVal lKey As Integer, ByRef lFrmType As Integer) As String
        '1.能删除的条件：单据未审核，且未装箱
        If LoadFromDB(lKey) = False Then
            strErrorMsg = "箱子信息加载出错!"
            Return False
        End If

        ' The IDs are copied right after loading, and the closing procedure call uses the order
        ' and house bill IDs held here.
        Dim TruckBill As Integer, HBillID As Integer, OrderBillID As Integer
        TruckBill = Me.TruckBillID
        HBillID = Me.HBillID
        OrderBillID = Me.OrderBillID

        ''.删除的时候如果有生成运输单，需要先删除运输单，再删除箱子
        Dim objTruck As New SvcTruckBill
        objTruck.SetService(G_objService)
        ' A container linked to an existing truck bill cannot be deleted until that truck bill has
        ' been removed.
        If objTruck.LoadFromDB(TruckBill) = True Then
            strErrorMsg = "请先删除相关集卡运输!"
            Return False
        End If

        '装柜明细
        Dim strSQL As String
        Dim dtResult As DataTable
        ' A single detail row is enough to block the deletion.
        strSQL = "select ConBillID from SvcConDetail where ConBillID =" & CStr(lKey)
        dtResult = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        If dtResult Is Nothing = False Then
            If dtResult.Rows.Count > 0 Then
                strErrorMsg = "已装箱不能删除!"
                Return False
            End If
        End If

        '主单新增的箱子不能删除
        If lFrmType = 0 And Me.HBillID > 0 Then
            strErrorMsg = "JOB单下新增的箱子，不能在主单下删除！"
            Return False
        End If

        '2.删除箱子
        If Me.Delete(lKey) = False Then
            strErrorMsg = "删除失败!" & MyBase.ErrorMessage
            Return False
        End If

        '3.删除的时候，需要重新计算分单料号件重体是否装箱
        G_objService.DB_ExecSelectSQL("exec [dbo].[App_FMSOBLSea] " & OrderBillID & "," & HBillID, False)
        Return True
    End Function

End Class
