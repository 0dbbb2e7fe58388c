' Builds a per-day warehouse analysis grid that shows, for each day in the chosen range, three
' columns headed 进, 出 and 存 under one date header. A first visit only fills the date pickers with
' the first of the current month and today. A postback with both dates on or after 2000-01-01
' extends the caption and group headers, builds matching filter clauses for the inbound and
' outbound tables from one set of form fields, and asks RenveTor.Finance for the table. It then
' drops the configured columns and binds the table. System values read on every request set the
' base caption, where the daily columns start, and which columns are hidden.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports CalvoBex
Imports WelraVio
Imports WelraVio.CustomControls

Public Class WMSAnalysisHisInItem
    Inherits SysPageBase

    ''' <summary>
    ''' Number of days in the range, counting both ends. It is set only on a valid postback and
    ''' stays 0 otherwise.
    ''' </summary>
    Public lDay As Integer = 0

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        Dim nQtyType As Integer

        ' QtyType only chooses the task code passed to GetWMSAnalysis. Values 1 to 3 pick their
        ' own codes; any other value keeps the default.
        nQtyType = G_objService.SB_MyVal(Me.Request.QueryString("QtyType"))

        '========================
        '增加功能
        '========================
        Dim strSysValue As String
        strSysValue = G_objService.DB_GetSystemValue(20985)
        Dim nMonthTitleCount As Integer
        ' Index of the first daily column. Each day's group header is placed from here.
        nMonthTitleCount = G_objService.SB_MyVal(G_objService.DB_GetSystemValue(20986))
        Dim strCaptionString As String
        strCaptionString = G_objService.DB_GetSystemValue(20987)
        Dim nLeaveTitleCount As Integer
        nLeaveTitleCount = G_objService.SB_MyVal(G_objService.DB_GetSystemValue(20988))
        ' The base caption is set before the postback branch, so a first visit shows only the
        ' fixed columns.
        CtlListviewGrid1.CaptionString = strCaptionString

        If Not IsPostBack Then
            ' 设置窗体的初始值
            CtlListviewGrid1.Running = False
            Dim dateNow As Date = CDate(Year(DateTime.Today) & "-" & Month(DateTime.Today) & "-01")
            dtDateFrom.Value = dateNow
            dtDateTo.Value = DateTime.Today
        Else

            If dtDateFrom.Value >= CDate("2000-1-1") And dtDateTo.Value >= CDate("2000-1-1") Then
                ' DateDiff excludes the end day, so 1 is added. Equal dates give 1, and a
                ' three-day span gives 3.
                lDay = DateDiff(DateInterval.Day, G_objService.DB_MyDate(dtDateFrom.Value), G_objService.DB_MyDate(dtDateTo.Value)) + 1

                '读取三个分组列头
                For i = 0 To DateDiff(DateInterval.Day, G_objService.DB_MyDate(dtDateFrom.Value), G_objService.DB_MyDate(dtDateTo.Value))
                    ' The loop runs once per day, adding three captions each time. If the end date
                    ' is earlier than the start date, no daily columns are added.
                    strCaptionString &= ",进[" & nLeaveTitleCount & "/1]"
                    strCaptionString &= ",出[" & nLeaveTitleCount & "/1]"
                    strCaptionString &= ",存[" & nLeaveTitleCount & "/1]"

                    ' Each day's header spans 3 columns. With nMonthTitleCount = 5, day 0 starts
                    ' at 5 and day 1 at 8, which matches the three captions just added.
                    CtlListviewGrid1.AddGroupHeader(nMonthTitleCount + (i * 3), 3, Format(DateAdd(DateInterval.Day, i, dtDateFrom.Value), "yyyy-MM-dd"))
                Next
                ' 设置列头的标题
                CtlListviewGrid1.CaptionString = strCaptionString

                '形成符合条件的语句
                Dim strInQuery As String = GetQrySQLWMSIn(mtCustomerNo.Value, mtWareHouseNo.Value, mtItemCargoNo.Value, "", txtItemStyleNo.Value, txtMaterialNameC.Value, txtItemCodeNo.Value, txtInItemMatch1No.Value)
                ' Both clauses get the same inputs, so the in and out sides are filtered alike.
                ' The cargo-code argument is passed empty, so only the material number filters the
                ' cargo column.
                Dim strOutQuery As String = GetQrySQLWMSOut(mtCustomerNo.Value, mtWareHouseNo.Value, mtItemCargoNo.Value, "", txtItemStyleNo.Value, txtMaterialNameC.Value, txtItemCodeNo.Value, txtInItemMatch1No.Value)

                Dim nLogTask As Integer = 15010
                Select Case nQtyType
                    Case 1
                        nLogTask = 15011
                    Case 2
                        nLogTask = 15012
                    Case 3
                        nLogTask = 15013
                End Select
                '设置数据资源，记录日志
                Dim objCargo As New RenveTor.Finance
                ' The finance object gets the page's service object before the query runs.
                objCargo.SetService(G_objService)

                Dim bLog As Boolean = False
                ' bLog starts False and is then passed to the grid together with the table.
                Dim dtCargo As DataTable = objCargo.GetWMSAnalysis(nLogTask, True, dtDateFrom.Value, dtDateTo.Value, strInQuery, strOutQuery, bLog)

                If strSysValue.Length > 0 Then
                    ' strSysValue is a comma-separated list of column names, read with 1-based
                    ' indexes. Each name must exist in dtCargo, because
                    ' DataColumnCollection.Remove throws when it doesn't.
                    For i = 1 To G_objService.SB_SeperateGetCount(strSysValue, ",")
                        dtCargo.Columns.Remove(G_objService.SB_SeperateGetItem(strSysValue, i, ","))
                    Next
                End If

                'Grid绑定DataTable
                CtlListviewGrid1.SetData(dtCargo, bLog)


            Else
                ' Shown when either date is missing or earlier than 2000-01-01. Nothing is queried
                ' in that case.
                m_strErrorMsg = "请输入开始日期和结束日期！"
            End If
        End If

        ' This is set on every request, whether or not the page posted back.
        CtlListviewGrid1.DoNewUpdate = 544
    End Sub
    ''' <summary>
    ''' Returns conditions that each start with " and ". Empty inputs are skipped, and all-empty
    ''' inputs give "". Single quotes are doubled to keep each value inside its literal, so O'Neil
    ''' becomes 'O''Neil'. The name is matched as a substring with LIKE.
    ''' </summary>
    Private Function GetQrySQLWMSIn(ByVal strCustomerNo As String, ByVal strWarehouseNo As String, ByVal strMaterialNo As String, ByVal strCargoCodeNo As String, _
                ByVal strCargoStyleNo As String, ByVal strCargoName As String, ByVal strItemCodeNo As String, ByVal strItemMatch1No As String) As String

        Dim strReturn As String = ""
        If strCustomerNo.Length > 0 Then
            strReturn &= " and WMSInMain.InCustomerNo='" & strCustomerNo.Replace("'", "''") & "'"
        End If
        If strWarehouseNo.Length > 0 Then
            strReturn &= " and WMSInMain.WareHouseNo='" & strWarehouseNo.Replace("'", "''") & "'"
        End If
        If strMaterialNo.Length > 0 Then
            strReturn &= " and WMSInItem.InItemCargoNo='" & strMaterialNo.Replace("'", "''") & "'"
        End If
        If strCargoName.Length > 0 Then
            strReturn &= " and WMSItCNo.MaterialNameC like '%" & strCargoName.Replace("'", "''") & "%'"
        End If
        If strCargoCodeNo.Length > 0 Then
            strReturn &= " and WMSInItem.InItemCargoNo='" & strCargoCodeNo.Replace("'", "''") & "'"
        End If
        If strCargoStyleNo.Length > 0 Then
            strReturn &= " and WMSInItem.InItemStyleNo='" & strCargoStyleNo.Replace("'", "''") & "'"
        End If
        If strItemCodeNo.Length > 0 Then
            strReturn &= " and WMSInItem.InItemCodeNo='" & strItemCodeNo.Replace("'", "''") & "'"
        End If
        If strItemMatch1No.Length > 0 Then
            strReturn &= " and WMSInItem.InItemMatch1No='" & strItemMatch1No.Replace("'", "''") & "'"
        End If
        Return strReturn
    End Function

    ''' <summary>
    ''' Mirrors GetQrySQLWMSIn for the outbound tables in the same order. Keep the two in step so
    ''' both sides of the analysis apply the same filters.
    ''' </summary>
    Private Function GetQrySQLWMSOut(ByVal strCustomerNo As String, ByVal strWarehouseNo As String, ByVal strMaterialNo As String, ByVal strCargoCodeNo As String, _
                ByVal strCargoStyleNo As String, ByVal strCargoName As String, ByVal strItemCodeNo As String, ByVal strItemMatch1No As String) As String

        Dim strReturn As String = ""
        If strCustomerNo.Length > 0 Then
            strReturn &= " and WMSOutMain.OutCustomerNo='" & strCustomerNo.Replace("'", "''") & "'"
        End If
        If strWarehouseNo.Length > 0 Then
            strReturn &= " and WMSOutMain.WareHouseNo='" & strWarehouseNo.Replace("'", "''") & "'"
        End If
        If strMaterialNo.Length > 0 Then
            strReturn &= " and WMSOutItem.OutItemCargoNo='" & strMaterialNo.Replace("'", "''") & "'"
        End If
        If strCargoName.Length > 0 Then
            strReturn &= " and WMSItCNo.MaterialNameC like '%" & strCargoName.Replace("'", "''") & "%'"
        End If
        If strCargoCodeNo.Length > 0 Then
            strReturn &= " and WMSOutItem.OutItemCargoNo='" & strCargoCodeNo.Replace("'", "''") & "'"
        End If
        If strCargoStyleNo.Length > 0 Then
            strReturn &= " and WMSOutItem.OutItemStyleNo='" & strCargoStyleNo.Replace("'", "''") & "'"
        End If
        If strItemCodeNo.Length > 0 Then
            strReturn &= " and WMSOutItem.OutItemCodeNo='" & strItemCodeNo.Replace("'", "''") & "'"
        End If
        If strItemMatch1No.Length > 0 Then
            strReturn &= " and WMSOutItem.OutItemMatch1No='" & strItemMatch1No.Replace("'", "''") & "'"
        End If
        Return strReturn
    End Function

End Class
