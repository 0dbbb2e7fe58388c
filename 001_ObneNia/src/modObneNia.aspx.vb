Imports System.Web.UI

''' <summary>
''' Shows every transport item on one truck trip in an editable grid and saves the signed quantity,
''' weight and volume entered for each row. Page_Load fills the grid from the database only on the
''' first request; BtnSave_ServerClick then reads the posted grid back. It checks every row and
''' calls SaveToDB only when no row fails. The first failing row stops the handler, leaving its
''' message in m_strErrorMsg and setting lok to 1.
''' </summary>
Public Class TMSTransItemSignQuantity
    Inherits WelraVio.SysPageBase
#Region "属性定义"
    ''' <summary>
    ''' The trip key is read from the query string on every request, postbacks included, so
    ''' BtnSave_ServerClick can use it when it loads the car bill.
    ''' </summary>
    Dim lMyTrkCarBillID As Integer = 0
    Dim lMyOrderBillID As Integer = 0
    ''' <summary>
    ''' Only the value 11 changes behaviour, in the grid-filling loop of Page_Load.
    ''' </summary>
    Dim lMySiteType As Integer = 0

    ''' <summary>
    ''' Both helpers need SetService before use, and Page_Load calls it at the start of every
    ''' request.
    ''' </summary>
    Dim oTrkStock As New Fennoza.AWTruckMain.TrkStock()
    Dim oTrkTransItem As New Fennoza.AWTruckMain.TrkTransItem()
    ''' <summary>
    ''' Holds 0 for each new page instance and is set to 1 by every validation failure in
    ''' BtnSave_ServerClick; nothing in this class sets it back.
    ''' </summary>
    Public lok As Integer = 0
    Public strTitle As String = ""
    Dim strTransBillID As String
#End Region

    ''' <summary>
    ''' Web Forms runs this before the button's ServerClick handler, so the service wiring and query
    ''' values are in place when saving. Grid data is loaded only on the first request, but the
    ''' column scripts and button text are applied on every request.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        '定义Service

        oTrkStock.SetService(G_objService)
        oTrkTransItem.SetService(G_objService)

        '从QueryString中获取条件
        lMyTrkCarBillID = G_objService.SB_MyVal(Request("TrkCarBillID"))
        lMySiteType = G_objService.SB_MyVal(Request("SiteType"))

        Dim strSQL As String = ""
        Dim objTable As DataTable = Nothing

        ' On postback the grid keeps the values the user posted, and these are what the save
        ' handler checks; reloading here would overwrite them with database values.
        If Not Page.IsPostBack Then
            ''设置默认值
            dtOrderNode9Date.Value = Now

            ' The query returns one row per transport item on the trip. Because every join is an
            ' inner join, an item whose cargo item, order, customer or MTObject row is missing
            ' does not appear. ISNULL turns missing planned and signed amounts into 0.
            strSQL = ""
            strSQL = strSQL & vbCrLf & "Select "
            strSQL = strSQL & vbCrLf & vbTab & "TrkTransItem.TrkTransItemID,"
            strSQL = strSQL & vbCrLf & vbTab & "TrkTransBill.TrkTransBillID,"
            strSQL = strSQL & vbCrLf & vbTab & "SvcOrderBill.OrderBillID,"
            strSQL = strSQL & vbCrLf & vbTab & "TrkTransItem.TrkCargoItemID,"
            strSQL = strSQL & vbCrLf & vbTab & "SvcOrderBill.OrderBillCode,"
            strSQL = strSQL & vbCrLf & vbTab & "SvcOrderBill.SubOrderBillCode,"
            strSQL = strSQL & vbCrLf & vbTab & "SvcOrderCustomer.CustomerCode,"
            strSQL = strSQL & vbCrLf & vbTab & "MTObject.ObjectNameC,"
            strSQL = strSQL & vbCrLf & vbTab & "IsNull(TrkTransItem.TransItemQty,0) As TransItemQty,"
            strSQL = strSQL & vbCrLf & vbTab & "IsNull(TrkTransItem.TransItemVol,0) As TransItemVol,"
            strSQL = strSQL & vbCrLf & vbTab & "IsNull(TrkTransItem.TransItemWT,0) As TransItemWT,"
            strSQL = strSQL & vbCrLf & vbTab & "IsNull(TrkTransItem.TransItemSignQty,0) As TransItemSignQty,"
            strSQL = strSQL & vbCrLf & vbTab & "IsNull(TrkTransItem.TransItemSignWT,0) As TransItemSignWT,"
            strSQL = strSQL & vbCrLf & vbTab & "IsNull(TrkTransItem.TransItemSignVol,0) As TransItemSignVol,"
            strSQL = strSQL & vbCrLf & vbTab & "TrkCarBill.LocDestNo"
            strSQL = strSQL & vbCrLf & vbTab & ",TrkCargoItem.CargoItemPerWT"
            strSQL = strSQL & vbCrLf & "From"
            strSQL = strSQL & vbCrLf & vbTab & "TrkCarBill Inner Join TrkTransBill On TrkCarBill.TrkCarBillID = TrkTransBill.TrkCarBillID"
            strSQL = strSQL & vbCrLf & vbTab & "Inner Join TrkTransItem On TrkTransBill.TrkTransBillID = TrkTransItem.TrkTransBillID"
            strSQL = strSQL & vbCrLf & vbTab & "inner join TrkCargoItem On TrkTransItem.TrkCargoItemID =TrkCargoItem.TrkCargoItemID"
            strSQL = strSQL & vbCrLf & vbTab & "Inner Join SvcOrderBill On TrkTransBill.OrderBillID = SvcOrderBill.OrderBillID"
            strSQL = strSQL & vbCrLf & vbTab & "Inner Join SvcOrderCustomer On SvcOrderBill.OrderCustomerID = SvcOrderCustomer.OrderCustomerID"
            strSQL = strSQL & vbCrLf & vbTab & "Inner Join MTObject On SvcOrderCustomer.CustomerNo = MTObject.ObjectNo"
            strSQL = strSQL & vbCrLf & "Where "
            strSQL = strSQL & vbCrLf & vbTab & "TrkCarBill.TrkCarBillID = " & lMyTrkCarBillID

            objTable = G_objService.DB_ExecSelectSQLTable(strSQL, False)
            ''清空GridControl
            CtlGridEdit1.ClearGridCtl(0)
            If objTable.Rows.Count > 0 Then
                Dim i As Integer
                For i = 0 To objTable.Rows.Count - 1
                    CtlGridEdit1.AddRow()
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TrkTransItemID")) = G_objService.SB_MyVal(objTable.Rows(i).Item("TrkTransItemID"))
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("OrderBillID")) = G_objService.SB_MyTrim(objTable.Rows(i).Item("OrderBillID"))
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TrkCargoItemID")) = G_objService.SB_MyTrim(objTable.Rows(i).Item("TrkCargoItemID"))
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("OrderBillCode")) = G_objService.SB_MyTrim(objTable.Rows(i).Item("OrderBillCode"))
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("SubOrderBillCode")) = G_objService.SB_MyTrim(objTable.Rows(i).Item("SubOrderBillCode"))
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("CustomerCode")) = G_objService.SB_MyTrim(objTable.Rows(i).Item("CustomerCode"))
                    ' The CustomerNo column receives ObjectNameC, the MTObject name matched on the
                    ' customer number, not the number itself.
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("CustomerNo")) = G_objService.SB_MyTrim(objTable.Rows(i).Item("ObjectNameC"))
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemQty")) = G_objService.SB_MyVal(objTable.Rows(i).Item("TransItemQty"))
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemWT")) = G_objService.SB_MyVal(objTable.Rows(i).Item("TransItemWT"))
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemVol")) = G_objService.SB_MyVal(objTable.Rows(i).Item("TransItemVol"))
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemSignQty")) = G_objService.SB_MyVal(objTable.Rows(i).Item("TransItemSignQty"))
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemSignWT")) = G_objService.SB_MyVal(objTable.Rows(i).Item("TransItemSignWT"))
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemSignVol")) = G_objService.SB_MyVal(objTable.Rows(i).Item("TransItemSignVol"))
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("LocDestNo")) = G_objService.SB_MyTrim(objTable.Rows(i).Item("LocDestNo"))
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("CargoItemPerWT")) = G_objService.SB_MyVal(objTable.Rows(i).Item("CargoItemPerWT"))

                    ' When SiteType is 11, the LocDestNo just read from the trip is replaced by
                    ' the fixed value "0002" on every row.
                    If lMySiteType = 11 Then
                        CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("LocDestNo")) = "0002"
                    End If
                Next i
            End If
        End If
        ' Builds a column script from live column indexes. For example, if TransItemSignWT is
        ' column 12 and CargoItemPerWT is column 15, the string is
        ' "onkeyup|OnGridTotalBadQty(%ROW%,12,15)", with the %ROW% token left as written. Both
        ' columns receive the same script.
        Dim strScript As String = "onkeyup|OnGridTotalBadQty(%ROW%," & CtlGridEdit1.CvtColNameToIdx("TransItemSignWT") & "," & CtlGridEdit1.CvtColNameToIdx("CargoItemPerWT") & ")"
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("TransItemSignWT")) = strScript
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("CargoItemPerWT")) = strScript

        ' The button text and tooltip come from numbered captions through DB_GetFieldCaption.
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)

    End Sub

    ''' <summary>
    ''' Runs two checks on each grid row in order: a cargo-item weight check, then an order weight
    ''' check. Any failure exits at once with a row-numbered message, so SaveToDB runs only after
    ''' every row passes.
    ''' </summary>
    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick

        Dim oCargoItem As New Fennoza.AWTruckMain.TrkCargoItem
        oCargoItem.SetService(G_objService)
        Dim strSQL As String = ""
        Dim objTable As DataTable = Nothing
        Dim cargoItemSignWTNum As Decimal = 0
        Dim cargoItemSmallWTNum As Decimal = 0
        Dim cargoItemBadWTNum As Decimal = 0
        ' Holds the result of the comparison against the cargo item's weight; True means the row
        ' fails.
        Dim cargoItemSignWT As Boolean = 0

        For iRow As Integer = 0 To CtlGridEdit1.Rows - 1
            ' Adds up the signed, small and bad weights of every other transport item on this
            ' row's cargo item. The TrkTransItemID filter leaves out this row's stored values, so
            ' the value typed in the grid replaces them instead of being counted twice.
            strSQL = ""
            strSQL = strSQL & vbCrLf & "Select "
            strSQL = strSQL & vbCrLf & vbTab & "ISNULL(SUM(TransItemSignWT),0) As 'TransItemSignWT'"
            strSQL = strSQL & vbCrLf & vbTab & ",ISNULL(SUM(TransItemSmallWT),0) As 'TransItemSmallWT'"
            strSQL = strSQL & vbCrLf & vbTab & ",ISNULL(SUM(TransItemBadWT) ,0) As 'TransItemBadWT'"
            strSQL = strSQL & vbCrLf & "From "
            strSQL = strSQL & vbCrLf & vbTab & "TrkTransItem  "
            strSQL = strSQL & vbCrLf & "Where "
            strSQL = strSQL & vbCrLf & vbTab & "TrkCargoItemID=" & CLng(G_objService.SB_MyVal(CtlGridEdit1.CellData(iRow, CtlGridEdit1.CvtColNameToIdx("TrkCargoItemID"))))
            strSQL = strSQL & vbCrLf & vbTab & "And TrkTransItemID<>" & CLng(G_objService.SB_MyVal(CtlGridEdit1.CellData(iRow, CtlGridEdit1.CvtColNameToIdx("TrkTransItemID"))))
            objTable = G_objService.DB_ExecSelectSQLTable(strSQL, False)
            ' An aggregate query with no GROUP BY returns one row, and ISNULL makes the sums 0
            ' when no other item shares the cargo item.
            If objTable.Rows.Count > 0 Then
                cargoItemSignWTNum = G_objService.SB_MyVal(objTable.Rows(0).Item("TransItemSignWT"))
                cargoItemSmallWTNum = G_objService.SB_MyVal(objTable.Rows(0).Item("TransItemSmallWT"))
                cargoItemBadWTNum = G_objService.SB_MyVal(objTable.Rows(0).Item("TransItemBadWT"))

                ' If the cargo item cannot be loaded, this row skips the cargo-item weight check.
                If oCargoItem.LoadFromDB(CtlGridEdit1.CellData(iRow, CtlGridEdit1.CvtColNameToIdx("TrkCargoItemID"))) Then
                    ' Net signed weight is others' signed weight plus this row's signed weight,
                    ' minus small and bad weight. Example: 30 + 25 - 2 - 1 = 52, which fails
                    ' against a CargoItemWT of 50; a result equal to CargoItemWT passes.
                    cargoItemSignWT = ((cargoItemSignWTNum + CtlGridEdit1.CellData(iRow, CtlGridEdit1.CvtColNameToIdx("TransItemSignWT")) - cargoItemSmallWTNum - cargoItemBadWTNum) > oCargoItem.CargoItemWT)
                    If cargoItemSignWT Then
                        ' The message numbers rows from 1, so grid index 0 is reported as row 1.
                        m_strErrorMsg = " 第 " & CStr(iRow + 1) & "行，签收吨数已超出，请核实数据。"
                        lok = 1
                        Exit Sub
                    End If
                End If
            End If

            ' The car bill is loaded again for each row. The order check runs only if the load
            ' succeeds and CarBillStatus is below 200; otherwise the row moves on with only the
            ' cargo-item check applied.
            Dim oCarBill As New Fennoza.AWTruckMain.TrkCarBill
            oCarBill.SetService(G_objService)
            Dim oTrkTransItem As New Fennoza.AWTruckMain.TrkTransItem
            oTrkTransItem.SetService(G_objService)

            If oCarBill.LoadFromDB(lMyTrkCarBillID) Then
                If oCarBill.CarBillStatus >= 200 Then
                Else
                    Dim dataTablecargo As DataTable = Nothing
                    Dim lQty As Decimal = 0
                    Dim lQty1 As Decimal = 0
                    Dim lQty2 As Decimal = 0
                    Dim lSignQty As Decimal = 0
                    Dim lSignQty1 As Decimal = 0
                    Dim lSignQty2 As Decimal = 0
                    ' Adds up planned and stored signed amounts over all cargo items of the row's
                    ' order. Only the weight totals, CargoItemWT and CargoItemSignWT, are used
                    ' below.
                    strSQL = ""
                    strSQL = strSQL & vbCrLf & "Select"
                    strSQL = strSQL & vbCrLf & vbTab & "ISNULL(SUM(TrkCargoItem.CargoItemQty),0) As 'CargoItemQty',"
                    strSQL = strSQL & vbCrLf & vbTab & "ISNULL(SUM(TrkCargoItem.CargoItemWT),0) As 'CargoItemWT',"
                    strSQL = strSQL & vbCrLf & vbTab & "ISNULL(SUM(TrkCargoItem.CargoItemVol),0) As 'CargoItemVol',"
                    strSQL = strSQL & vbCrLf & vbTab & "ISNULL(SUM(TrkCargoItem.CargoItemSignQty),0) As 'CargoItemSignQty',"
                    strSQL = strSQL & vbCrLf & vbTab & "ISNULL(SUM(TrkCargoItem.CargoItemSignWT),0) As 'CargoItemSignWT',"
                    strSQL = strSQL & vbCrLf & vbTab & "ISNULL(SUM(TrkCargoItem.CargoItemSignVol),0) As 'CargoItemSignVol' "
                    strSQL = strSQL & vbCrLf & "From "
                    strSQL = strSQL & vbCrLf & vbTab & "TrkCargoItem "
                    strSQL = strSQL & vbCrLf & "Where "
                    strSQL = strSQL & vbCrLf & vbTab & "TrkCargoItem.OrderBillID= " & CLng(G_objService.SB_MyVal(CtlGridEdit1.CellData(iRow, CtlGridEdit1.CvtColNameToIdx("OrderBillID"))))

                    dataTablecargo = G_objService.DB_ExecSelectSQLTable(strSQL, False)
                    If dataTablecargo.Rows.Count > 0 Then

                        lQty = G_objService.SB_MyVal(dataTablecargo.Rows(0).Item("CargoItemQty"))
                        lQty1 = G_objService.SB_MyVal(dataTablecargo.Rows(0).Item("CargoItemWT"))
                        lQty2 = G_objService.SB_MyVal(dataTablecargo.Rows(0).Item("CargoItemVol"))

                        lSignQty = G_objService.SB_MyVal(dataTablecargo.Rows(0).Item("CargoItemSignQty"))
                        lSignQty1 = G_objService.SB_MyVal(dataTablecargo.Rows(0).Item("CargoItemSignWT"))
                        lSignQty2 = G_objService.SB_MyVal(dataTablecargo.Rows(0).Item("CargoItemSignVol"))

                        Dim wtTotal As Decimal = 0
                        Dim WTNum As Decimal = 0
                        Dim WTVol As Decimal = 0
                        ' When signed weight and signed quantity are both 0, the planned values
                        ' are checked instead. Example: signed 0 and 0 with planned quantity 10
                        ' and weight 5 gives wtTotal 10 and WTNum 5.
                        If CtlGridEdit1.CellData(iRow, CtlGridEdit1.CvtColNameToIdx("TransItemSignWT")) = 0 And CtlGridEdit1.CellData(iRow, CtlGridEdit1.CvtColNameToIdx("TransItemSignQty")) = 0 Then

                            wtTotal = CDec(CtlGridEdit1.CellData(iRow, CtlGridEdit1.CvtColNameToIdx("TransItemQty")))
                            WTNum = CDec(CtlGridEdit1.CellData(iRow, CtlGridEdit1.CvtColNameToIdx("TransItemWT")))
                            WTVol = CDec(CtlGridEdit1.CellData(iRow, CtlGridEdit1.CvtColNameToIdx("TransItemVol")))
                        Else
                            wtTotal = CDec(CtlGridEdit1.CellData(iRow, CtlGridEdit1.CvtColNameToIdx("TransItemSignQty")))
                            WTNum = CDec(CtlGridEdit1.CellData(iRow, CtlGridEdit1.CvtColNameToIdx("TransItemSignWT")))
                            WTVol = CDec(CtlGridEdit1.CellData(iRow, CtlGridEdit1.CvtColNameToIdx("TransItemSignVol")))
                        End If

                        ' Both quantity and weight must be above 0. A row with either at 0 or
                        ' below fails with a separate message, and volume is never tested.
                        If wtTotal > 0 And WTNum > 0 Then
                            ' Stored signed weight plus this row's weight may not exceed the
                            ' order's total weight. Example: a total of 100 with 80 already signed
                            ' fails a row weight of 25 (105) and passes 20 (exactly 100).
                            If lQty1 < lSignQty1 + WTNum Then
                                m_strErrorMsg = " 第 " & CStr(iRow + 1) & "行，订单签收吨数错误，请核实数据。"
                                lok = 1
                                Exit Sub
                            End If
                        Else
                            m_strErrorMsg = " 第 " & CStr(iRow + 1) & "行，签收吨数错误，请核实数据。"
                            lok = 1
                            Exit Sub
                        End If
                    End If
                End If
            End If
        Next

        ' Reached only when no row exited early, meaning every row passed or skipped both checks.
        SaveToDB()

    End Sub
    '各行签收件数,重量,体积写入运输明细
    Private Sub SaveToDB()
        For iRow As Integer = 0 To CtlGridEdit1.Rows - 1
            If Not oTrkTransItem.LoadFromDB(CInt(G_objService.SB_MyVal(CtlGridEdit1.CellData(iRow, CtlGridEdit1.CvtColNameToIdx("TrkTransItemID"))))) Then Continue For
            oTrkTransItem.TransItemSignQty = G_objService.SB_MyVal(CtlGridEdit1.CellData(iRow, CtlGridEdit1.CvtColNameToIdx("TransItemSignQty")))
            oTrkTransItem.TransItemSignWT = G_objService.SB_MyVal(CtlGridEdit1.CellData(iRow, CtlGridEdit1.CvtColNameToIdx("TransItemSignWT")))
            oTrkTransItem.TransItemSignVol = G_objService.SB_MyVal(CtlGridEdit1.CellData(iRow, CtlGridEdit1.CvtColNameToIdx("TransItemSignVol")))
            If Not oTrkTransItem.SaveToDB() Then
                m_strErrorMsg = "Save Data Failed! " & oTrkTransItem.ErrorMessage
                lok = 1
                Exit Sub
            End If
        Next
        m_strErrorMsg = "Save Successfully"
        lok = 1
    End Sub
End Class
