' Lets a user record signed-for quantity, weight and volume for each transport item on one truck
' car bill. Page_Load runs on every request: it binds the business objects to the shared service,
' reads the car bill ID and site type, and checks a system parameter against a fixed set of codes.
' Only on the first request does it fill the grid from a joined query. BtnSave_ServerClick then
' checks every row against its cargo item's totals and calls SaveToDB only if no row fails.
' SaveToDB writes the signed values per transport item and stamps a sign date on each cargo item.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Public Class TMSUpTruckSigendQuantity
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' Refilled from the request in each Page_Load, so SaveToDB still sees it on postback; SaveToDB
    ''' does nothing while it is 0.
    ''' </summary>
    Dim lMyTrkCarBillID As Integer = 0
    Dim lMyOrderBillID As Integer = 0
    Dim lMySiteType As Integer = 0
    ''' <summary>
    ''' Bound to the shared service at the start of every Page_Load.
    ''' </summary>
    Private oTrkStock As New Fennoza.AWTruckMain.TrkStock
    Dim oTrkTransItem As New Fennoza.AWTruckMain.TrkTransItem
    ''' <summary>
    ''' Set to 1 when the save is rejected by the per-row weight check.
    ''' </summary>
    Public lok As Integer = 0
    Public strTitle As String = ""
    Dim strTransBillID As String


    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        oTrkStock.SetService(G_objService)
        oTrkTransItem.SetService(G_objService)

        ' Request(name) searches query string, form, cookies and server variables in turn, so
        ' either a URL or a posted field can supply these IDs.
        lMyTrkCarBillID = G_objService.SB_MyVal(Request("TrkCarBillID"))
        lMySiteType = G_objService.SB_MyVal(Request("SiteType"))
        Dim strParaCode As String = G_objService.LG_GetParaStr(101)
        ' Any parameter value outside these six codes shows an alert, closes the dialog and leaves
        ' Page_Load early, before the grid is filled and the button captions are set.
        If G_objService.LG_GetParaStr(101) <> "ZSQ-ZT" And G_objService.LG_GetParaStr(101) <> "FSXLD-09" And G_objService.LG_GetParaStr(101) <> "HD17" And G_objService.LG_GetParaStr(101) <> "HD18" And G_objService.LG_GetParaStr(101) <> "JZX-ZT" And G_objService.LG_GetParaStr(101) <> "HD01" Then
            Response.Write("<script>alert('用户无权限!'); G_DialogClose(1);</script>")
            Exit Sub

        End If
        Dim strSQL As String = ""
        Dim oTable As DataTable = Nothing
        ' The grid is loaded only on the first request, so values the user edits survive postbacks
        ' and reach the save handler.
        If IsPostBack = False Then
            ' The sign date defaults to the current time and can be changed before saving.
            dtOrderNode9Date.Value = Now()
            strSQL = ""
            strSQL += vbCrLf & "Select "
            strSQL += vbCrLf & vbTab & "TrkTransItem.TrkTransItemID,"
            strSQL += vbCrLf & vbTab & "TrkTransBill.TrkTransBillID,"
            strSQL += vbCrLf & vbTab & "SvcOrderBill.OrderBillID,"
            strSQL += vbCrLf & vbTab & "TrkTransItem.TrkCargoItemID,"
            strSQL += vbCrLf & vbTab & "SvcOrderBill.OrderBillCode,"
            strSQL += vbCrLf & vbTab & "SvcOrderBill.SubOrderBillCode,"
            strSQL += vbCrLf & vbTab & "SvcOrderCustomer.CustomerCode,"
            strSQL += vbCrLf & vbTab & "MTObject.ObjectNameC,"
            ' IsNull maps missing quantities to 0, so the numeric grid cells never receive DBNull.
            strSQL += vbCrLf & vbTab & "IsNull(TrkTransItem.TransItemQty,0) As TransItemQty,"
            strSQL += vbCrLf & vbTab & "IsNull(TrkTransItem.TransItemVol,0) As TransItemVol,"
            strSQL += vbCrLf & vbTab & "IsNull(TrkTransItem.TransItemWT,0) As TransItemWT,"
            strSQL += vbCrLf & vbTab & "IsNull(TrkTransItem.TransItemSignQty,0) As TransItemSignQty,"
            strSQL += vbCrLf & vbTab & "IsNull(TrkTransItem.TransItemSignWT,0) As TransItemSignWT,"
            strSQL += vbCrLf & vbTab & "IsNull(TrkTransItem.TransItemSignVol,0) As TransItemSignVol,"
            strSQL += vbCrLf & vbTab & "TrkCarBill.LocDestNo"
            strSQL += vbCrLf & vbTab & ",TrkCargoItem.CargoItemPerWT"
            strSQL += vbCrLf & "From"
            strSQL += vbCrLf & vbTab & "TrkCarBill Inner Join TrkTransBill On TrkCarBill.TrkCarBillID = TrkTransBill.TrkCarBillID"
            strSQL += vbCrLf & vbTab & "Inner Join TrkTransItem On TrkTransBill.TrkTransBillID = TrkTransItem.TrkTransBillID"
            strSQL += vbCrLf & vbTab & "inner join TrkCargoItem On TrkTransItem.TrkCargoItemID =TrkCargoItem.TrkCargoItemID"
            strSQL += vbCrLf & vbTab & "Inner Join SvcOrderBill On TrkTransBill.OrderBillID = SvcOrderBill.OrderBillID"
            strSQL += vbCrLf & vbTab & "Inner Join SvcOrderCustomer On SvcOrderBill.OrderCustomerID = SvcOrderCustomer.OrderCustomerID"
            strSQL += vbCrLf & vbTab & "Inner Join MTObject On SvcOrderCustomer.CustomerNo = MTObject.ObjectNo"
            strSQL += vbCrLf & "Where "
            ' One result row per transport item on any transport bill belonging to this car bill;
            ' the inner joins drop items lacking a cargo item, order, customer or object record.
            strSQL += vbCrLf & vbTab & "TrkCarBill.TrkCarBillID = " & lMyTrkCarBillID
            oTable = G_objService.DB_ExecSelectSQLTable(strSQL, False)
            ' Cleared before rows are added, so row index i lines up with result row i; an empty
            ' result leaves the grid empty.
            CtlGridEdit1.ClearGridCtl(0)

            If oTable.Rows.Count > 0 Then
                For i As Integer = 0 To oTable.Rows.Count - 1
                    CtlGridEdit1.AddRow()
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TrkTransItemID")) = G_objService.SB_MyVal(oTable.Rows(i)("TrkTransItemID"))
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("OrderBillID")) = G_objService.SB_MyTrim(oTable.Rows(i)("OrderBillID"))
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TrkCargoItemID")) = G_objService.SB_MyTrim(oTable.Rows(i)("TrkCargoItemID"))
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("OrderBillCode")) = G_objService.SB_MyTrim(oTable.Rows(i)("OrderBillCode"))
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("SubOrderBillCode")) = G_objService.SB_MyTrim(oTable.Rows(i)("SubOrderBillCode"))
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("CustomerCode")) = G_objService.SB_MyTrim(oTable.Rows(i)("CustomerCode"))
                    ' The CustomerNo column displays the object name, not the customer number.
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("CustomerNo")) = G_objService.SB_MyTrim(oTable.Rows(i)("ObjectNameC"))
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemQty")) = G_objService.SB_MyVal(oTable.Rows(i)("TransItemQty"))
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemWT")) = G_objService.SB_MyVal(oTable.Rows(i)("TransItemWT"))
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemVol")) = G_objService.SB_MyVal(oTable.Rows(i)("TransItemVol"))
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemSignQty")) = G_objService.SB_MyVal(oTable.Rows(i)("TransItemSignQty"))
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemSignWT")) = G_objService.SB_MyVal(oTable.Rows(i)("TransItemSignWT"))
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemSignVol")) = G_objService.SB_MyVal(oTable.Rows(i)("TransItemSignVol"))
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("LocDestNo")) = G_objService.SB_MyTrim(oTable.Rows(i)("LocDestNo"))
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("CargoItemPerWT")) = G_objService.SB_MyVal(oTable.Rows(i)("CargoItemPerWT"))

                    ' For site type 11 the destination shown in every row is replaced by a fixed
                    ' code rather than the car bill's own value.
                    If lMySiteType = 11 Then
                        CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("LocDestNo")) = "0002"
                    End If
                Next i
            End If
        End If
        ' Captions are reloaded on every request, postbacks included.
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
    End Sub

    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        Dim objTrkCargoItem As New Fennoza.AWTruckMain.TrkCargoItem
        objTrkCargoItem.SetService(G_objService)
        For i As Integer = 0 To CtlGridEdit1.Rows - 1
            ' Rows whose cargo item cannot be loaded are not checked.
            If objTrkCargoItem.LoadFromDB(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TrkCargoItemID"))) = True Then
                ' Projected signed weight is the cargo item's existing signed weight plus this
                ' row's entry, minus bad and small weight; e.g. 10 + 5 − 1 − 1 = 13 exceeds a
                ' cargo weight of 12, so the row is reported.
                If objTrkCargoItem.CargoItemSignWT + CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemSignWT")) - objTrkCargoItem.CargoItemBadWT - objTrkCargoItem.CargoItemSmallWT > objTrkCargoItem.CargoItemWT Then
                    ' Messages accumulate, each with the 1-based row number, so every failing row
                    ' is listed at once.
                    m_strErrorMsg = m_strErrorMsg & vbCrLf & " 第 " & (i + 1) & "行，签收吨数已超出，请核实数据。"
                End If
            End If
        Next i
        ' A single failing row blocks the whole save, so nothing is written unless every row
        ' passes.
        If m_strErrorMsg.Length > 0 Then
            lok = 1
            Exit Sub
        End If
        SaveToDB()
    End Sub

    Private Sub SaveToDB()
        If lMyTrkCarBillID > 0 Then
            Dim objTrkCarBill As New Fennoza.AWTruckMain.TrkCarBill
            objTrkCarBill.SetService(G_objService)
            Dim objTrkTransItem As New Fennoza.AWTruckMain.TrkTransItem
            objTrkTransItem.SetService(G_objService)
            If objTrkCarBill.LoadFromDB(lMyTrkCarBillID) = True Then
                Dim objFinFee As New Fennoza.AWFinMain.FinFee
                objFinFee.SetService(G_objService)
                Dim lOrderBillID As Integer = 0
                Dim lTrkCargoItemID As Integer = 0
                Dim lTrkTransItemID As Integer = 0
                Dim dSignDate As Date
                ' The date is parsed once for all rows; a failed parse is only reported later,
                ' after each row's item has already been saved.
                Dim bSignDate As Boolean = Date.TryParse(Convert.ToString(dtOrderNode9Date.Value), dSignDate)
                For i As Integer = 0 To CtlGridEdit1.Rows - 1
                    ' Grid cells are converted implicitly to Integer and Decimal here, so a
                    ' non-numeric cell would throw.
                    lTrkTransItemID = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TrkTransItemID"))
                    lTrkCargoItemID = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TrkCargoItemID"))
                    Dim dTransItemQty As Decimal = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemQty"))
                    Dim dTransItemVol As Decimal = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemVol"))
                    Dim dTransItemWT As Decimal = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemWT"))
                    Dim dTransItemSignQty As Decimal = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemSignQty"))
                    Dim dTransItemSignWT As Decimal = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemSignWT"))
                    Dim dTransItemSignVol As Decimal = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemSignVol"))

                    ' Rows whose transport item cannot be loaded are skipped without setting an
                    ' error.
                    If objTrkTransItem.LoadFromDB(lTrkTransItemID) = True Then
                        ' A signed weight of zero or less means "sign for everything that
                        ' remains": all three signed values, including any entered quantity and
                        ' volume, are replaced by shipped minus bad minus small. For example
                        ' weight 20, bad 2, small 1 gives 17.
                        If dTransItemSignWT <= 0 Then
                            dTransItemSignWT = objTrkTransItem.TransItemWT - objTrkTransItem.TransItemBadWT - objTrkTransItem.TransItemSmallWT
                            dTransItemSignQty = objTrkTransItem.TransItemQty - objTrkTransItem.TransItemBadQty - objTrkTransItem.TransItemSmallQty
                            dTransItemSignVol = objTrkTransItem.TransItemVol - objTrkTransItem.TransItemBadVol - objTrkTransItem.TransItemSmallVol
                        End If
                        objTrkTransItem.TransItemSignQty = dTransItemSignQty
                        objTrkTransItem.TransItemSignWT = dTransItemSignWT
                        objTrkTransItem.TransItemSignVol = dTransItemSignVol
                        ' The cargo item's date is only touched after the transport item saves
                        ' successfully.
                        If objTrkTransItem.SaveToDB = True Then
                            ' OrElse skips the update when the date did not parse, yet still
                            ' records an error; the invariant format keeps the SQL literal the
                            ' same under any server culture.
                            If bSignDate = False OrElse G_objService.DB_ExecUpdateSQL("Update TrkCargoItem Set CargoItemSignDate='" & dSignDate.ToString("yyyyMMdd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "' Where TrkCargoItemID=" & lTrkCargoItemID, False) = False Then
                                ' The error text is assigned, not appended, so a later failure
                                ' replaces an earlier one with the same message.
                                m_strErrorMsg = "运单签收数量登记错误!"
                            End If
                        Else
                            m_strErrorMsg = "运单签收数量登记错误!"
                        End If
                    End If
                Next i
                ' The success message is set only when no row recorded an error during this loop.
                If m_strErrorMsg.Length = 0 Then
                    m_strErrorMsg = "运单签收成功!"
                End If
            End If
        End If
    End Sub
End Class
