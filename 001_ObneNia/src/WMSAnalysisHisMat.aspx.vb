''' <summary>
''' Builds a daily inbound/outbound/stock report grid for the chosen date range and filters. On the
''' first load it only sets default dates, from the first of this month to today. On postback it
''' adds date-driven columns and group headers to the grid caption. It then turns the filters into
''' two SQL condition strings, one for inbound tables and one for outbound. Both strings go with a
''' config ID to RenveTor.Finance.GetWMSAnalysis, and the returned table, minus the columns listed
''' in a system setting, is bound to the grid.
''' </summary>
Public Class WMSAnalysisHisMat
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Holds the inclusive day count of the range after a valid postback, e.g. the 1st to the 3rd
    ''' gives 3; it stays 0 otherwise.
    ''' </summary>
    Public lDay As Integer = 0
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim i As Integer
        ' Picks the report config: QtyType 1, 2 or 3 selects 15001–15003, and any other or missing
        ' value leaves 15000.
        Dim lQtyType As Integer = G_objService.SB_MyVal(Request.QueryString("QtyType"))
        Dim lStartCol As Integer
        Dim strSelCol As String
        Dim lColNum As Integer
        Dim strColForm As String

        ' These four settings give the columns to drop from the result, the first per-day column
        ' index, the base caption format and the number placed inside each day's column format.
        strSelCol = G_objService.DB_GetSystemValue(20980)
        lStartCol = G_objService.SB_MyVal(G_objService.DB_GetSystemValue(20981))
        strColForm = G_objService.DB_GetSystemValue(20982)
        lColNum = G_objService.SB_MyVal(G_objService.DB_GetSystemValue(20983))
        ' Set before the postback check, so the first load shows only the base columns.
        CtlListviewGrid1.CaptionString = strColForm

        If Not IsPostBack Then
            CtlListviewGrid1.Running = False

            ' Builds a "year-month-01" string that is converted implicitly to the first day of the
            ' current month.
            Dim dtFrom As Date = Year(Today) & "-" & Month(Today) & "-01"
            dtDateFrom.Value = dtFrom
            dtDateTo.Value = Today
        Else
            ' Both dates must be on or after 2000-01-01; otherwise no query runs and an error
            ' message is set.
            If dtDateFrom.Value >= CDate("2000-1-1") And dtDateTo.Value >= CDate("2000-1-1") Then
                '合计
                Call CtlListviewGrid1.AddGroupHeader(lStartCol - 6, 2, "合计")
                '平均
                Call CtlListviewGrid1.AddGroupHeader(lStartCol - 4, 3, "平均")
                Dim n As Integer
                n = DateDiff("d", G_objService.DB_MyDate(dtDateFrom.Value), G_objService.DB_MyDate(dtDateTo.Value)) + 1
                lDay = n

                ' Runs once per day of the range, adding three columns per day. Day i's header
                ' starts at lStartCol + i*3, e.g. i = 2 starts at lStartCol + 6. If the end date
                ' is before the start, the loop runs zero times.
                For i = 0 To DateDiff("d", G_objService.DB_MyDate(dtDateFrom.Value), G_objService.DB_MyDate(dtDateTo.Value))
                    strColForm &= ",进[" & lColNum & "/1]"
                    strColForm &= ",出[" & lColNum & "/1]"
                    strColForm &= ",存[" & lColNum & "/1]"

                    Call CtlListviewGrid1.AddGroupHeader(lStartCol + (i * 3), 3, Format(DateAdd(DateInterval.Day, i, dtDateFrom.Value), "yyyy-MM-dd"))
                Next i
                CtlListviewGrid1.CaptionString = strColForm
                ' Each fragment is empty or a chain of clauses starting with " and ", so it can be
                ' appended to an existing WHERE.
                Dim strInQtySQL As String = GetQrySQLWMSIn(mtCustomerNo.Value, mtWareHouseNo.Value, mtItemCargoNo.Value,
                                             txtItemCodeNo.Value, txtItemStyleNo.Value, txtMaterialNameC.Value, ctInItemStatus.Value, txtInItemMatch1No.Value)
                Dim strOutQtySQL As String = GetQrySQLWMSOut(mtCustomerNo.Value, mtWareHouseNo.Value, mtItemCargoNo.Value,
                                             txtItemCodeNo.Value, txtItemStyleNo.Value, txtMaterialNameC.Value, ctInItemStatus.Value, txtInItemMatch1No.Value)

                Dim lConfigID As Integer = 15000
                Select Case lQtyType
                    Case 1
                        lConfigID = 15001
                    Case 2
                        lConfigID = 15002
                    Case 3
                        lConfigID = 15003
                End Select
                Dim objFinance As New RenveTor.Finance
                Call objFinance.SetService(G_objService)
                Dim blnLook As Boolean = False
                Dim dt As DataTable = objFinance.GetWMSAnalysis(lConfigID, True, dtDateFrom.Value, dtDateTo.Value, strInQtySQL, strOutQtySQL, blnLook)
                ' Names are comma-separated and removed one by one; DataColumnCollection.Remove
                ' throws if a name is not in the table.
                If strSelCol.Length > 0 Then
                    For i = 1 To G_objService.SB_SeperateGetCount(strSelCol, ",")
                        dt.Columns.Remove(G_objService.SB_SeperateGetItem(strSelCol, i, ","))
                    Next i
                End If

                Call CtlListviewGrid1.SetData(dt, blnLook)
            Else
                m_strErrorMsg = "请输入开始日期和结束日期！"
            End If
        End If
        ' Set on every request, after the postback branch.
        CtlListviewGrid1.DoNewUpdate = 544

    End Sub
    ''' <summary>
    ''' Appends one clause per non-empty filter, doubling single quotes, e.g. customer O'K gives "
    ''' and WMSInMain.InCustomerNo='O''K'". The name filter is a contains-LIKE, and a negative
    ''' status adds no status clause.
    ''' </summary>
    Private Function GetQrySQLWMSIn(ByVal strCustomerNo As String, ByVal strWarehouseNo As String, ByVal strMaterialNo As String,
                                  ByVal strCargoCodeNo As String, ByVal strCargoStyleNo As String, ByVal strCargoName As String,
                                  ByVal lCargoStatus As Integer, ByVal strItemMatch1No As String) As String
        Dim strQrySQL As String = ""

        If strCustomerNo.Length > 0 Then strQrySQL &= " and WMSInMain.InCustomerNo='" & Replace(strCustomerNo, "'", "''") & "'"

        If strWarehouseNo.Length > 0 Then strQrySQL &= " and WMSInMain.WareHouseNo='" & Replace(strWarehouseNo, "'", "''") & "'"

        If strMaterialNo.Length > 0 Then strQrySQL &= " and WMSInItem.InItemCargoNo='" & Replace(strMaterialNo, "'", "''") & "'"

        If strCargoName.Length > 0 Then strQrySQL &= " and WMSItCNo.MaterialNameC like '%" & Replace(strCargoName, "'", "''") & "%'"

        If strCargoCodeNo.Length > 0 Then strQrySQL &= " and WMSInItem.InItemCodeNo='" & Replace(strCargoCodeNo, "'", "''") & "'"

        If strCargoStyleNo.Length > 0 Then strQrySQL &= " and WMSInItem.InItemStyleNo='" & Replace(strCargoStyleNo, "'", "''") & "'"

        If lCargoStatus >= 0 Then strQrySQL &= " and WMSInItem.InItemStatus=" & lCargoStatus

        If strItemMatch1No.Length > 0 Then strQrySQL &= " and WMSInItem.InItemMatch1No='" & Replace(strItemMatch1No, "'", "''") & "'"

        Return strQrySQL
    End Function
    ''' <summary>
    ''' Mirrors GetQrySQLWMSIn on the outbound tables, except that status filters
    ''' WMSPalletDtl.PalletDtlStatus rather than an item status column.
    ''' </summary>
    Private Function GetQrySQLWMSOut(ByVal strCustomerNo As String, ByVal strWarehouseNo As String, ByVal strMaterialNo As String,
                                  ByVal strCargoCodeNo As String, ByVal strCargoStyleNo As String, ByVal strCargoName As String,
                                  ByVal lCargoStatus As Integer, ByVal strItemMatch1No As String) As String
        Dim strQrySQL As String = ""

        If strCustomerNo.Length > 0 Then strQrySQL &= " and WMSOutMain.OutCustomerNo='" & Replace(strCustomerNo, "'", "''") & "'"

        If strWarehouseNo.Length > 0 Then strQrySQL &= " and WMSOutMain.WareHouseNo='" & Replace(strWarehouseNo, "'", "''") & "'"

        If strMaterialNo.Length > 0 Then strQrySQL &= " and WMSOutItem.OutItemCargoNo='" & Replace(strMaterialNo, "'", "''") & "'"

        If strCargoName.Length > 0 Then strQrySQL &= " and WMSItCNo.MaterialNameC like '%" & Replace(strCargoName, "'", "''") & "%'"

        If strCargoCodeNo.Length > 0 Then strQrySQL &= " and WMSOutItem.OutItemCodeNo='" & Replace(strCargoCodeNo, "'", "''") & "'"

        If strCargoStyleNo.Length > 0 Then strQrySQL &= " and WMSOutItem.OutItemStyleNo='" & Replace(strCargoStyleNo, "'", "''") & "'"

        If lCargoStatus >= 0 Then strQrySQL &= " and WMSPalletDtl.PalletDtlStatus=" & lCargoStatus

        If strItemMatch1No.Length > 0 Then strQrySQL &= " and WMSOutItem.OutItemMatch1No='" & Replace(strItemMatch1No, "'", "''") & "'"

        Return strQrySQL
    End Function
End Class
