Imports System
Imports System.Web.UI
Imports System.Xml

''' <summary>
''' Builds one of three stock reports per postback, chosen by the WeekIndex query value, and hands
''' the result to Ctllistview1 as XML text. Every query runs through G_objService, which this page
''' inherits from SysPageBase. The report functions read filter values directly from the page's
''' controls as well as from their parameters, so they only work inside this page's request.
''' </summary>
Public Class AnalysisWMS
    Inherits WelraVio.SysPageBase

    Private designerPlaceholderDeclaration As System.Object
    ''' <summary>
    ''' Set only in mode 502 on a postback that has both dates, to the number of days in the range
    ''' counted inclusively. For example, the 1st to the 3rd of a month gives 2 + 1 = 3. Otherwise
    ''' it keeps its initial 0.
    ''' </summary>
    Public lDay As Integer = 0

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '此调用是 Web 窗体设计器所必需的。
        InitializeComponent()

        '在此处放置初始化页的用户代码
    End Sub

    ''' <summary>
    ''' Runs on every request. It first picks the column captions for the chosen mode, then, on
    ''' postbacks only, runs the matching report function and loads its XML into the list. Modes 501
    ''' and 502 stop early with a browser alert when a date is missing, so no report function ever
    ''' runs without both dates in those modes.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim nQueryIndex As Integer
        Dim nWeekIndex As Integer
        Dim strExpendFee As String
        Dim I As Integer
        Dim nDay As Integer

        nQueryIndex = Me.G_objService.SB_MyVal(Request.QueryString("QueryIndex"))
        nWeekIndex = Me.G_objService.SB_MyVal(Request.QueryString("WeekIndex"))
        ' A positive QueryIndex selects the saved query for CtlQuery1. Modes 500 and 502 overwrite
        ' QryIdx with -1 further down, so this value only lasts in mode 501 or in an unmatched
        ' mode.
        If nQueryIndex > 0 Then
            CtlQuery1.QryIdx = nQueryIndex
        End If

        ' Clearing the caption first means an unmatched WeekIndex, or the first load of mode 501
        ' or 502, shows a list with no column captions.
        Ctllistview1.CaptionString = ""

        ' Subtracting 500 maps WeekIndex values 500, 501 and 502 to cases 0, 1 and 2. Any other
        ' value, including a missing one, matches no case, leaves the caption empty and loads no
        ' data on postback.
        Select Case nWeekIndex - 500
            Case 0
                CtlQuery1.QryIdx = -1
                ' These twelve entries have the same count and order as the twelve columns
                ' WMSKucun adds to its DataTable. A column added or moved there needs the same
                ' change here.
                Ctllistview1.CaptionString = "操作仓库[2500/0],客户[2500/0],客户订单号[1000/0],货物名称[2000/0],物料代码[1000/0],货物型号[2000/0],包装方式[1000/0],总重量[1000/1],库存PCS[1000/1],入库日期[1000/0],库存日期[1200/0],在库天数[1200/1]"

            Case 1
                ' On the first load of mode 501 nothing is set here, because the dates are only
                ' checked once the user posts back.
                If Me.IsPostBack = False Then
                Else
                    ' A date before 2000-1-1 counts as not entered. Both dates must be entered
                    ' before the per-day captions can be built, because the loop below needs both
                    ' ends of the range.
                    If dtDateFrom.Value >= CDate("2000-1-1") And dtDateTo.Value >= CDate("2000-1-1") Then

                        strExpendFee = "操作仓库[2500/0],客户[2500/0],客户订单号[1000/0],货物名称[2000/0],物料代码[1000/0],货物型号[2000/0],包装方式[1000/0]"
                        For I = 0 To Me.G_objService.DB_MyDate(dtDateTo.Value).Subtract(Me.G_objService.DB_MyDate(dtDateFrom.Value)).Days
                            strExpendFee = strExpendFee & "," & Me.G_objService.SB_MyTrim(DateAdd(DateInterval.Day, I, Me.G_objService.DB_MyDate(dtDateFrom.Value))) & "[1000/0]"
                        Next
                        Ctllistview1.CaptionString = strExpendFee
                    Else
                        ' The alert script is written straight into the response. Exit Sub then
                        ' skips the IsSort setting, the data load and the DoNewUpdate assignment
                        ' at the end of this method.
                        Response.Write("<script>alert('请录入相关日期!');</script>")
                        Exit Sub
                    End If
                End If
            Case 2
                ' Mode 502 always ignores any QueryIndex and its saved query. This means GetQrySQL
                ' passed to WMSKucunNew0827 reflects QryIdx -1.
                CtlQuery1.QryIdx = -1

                If Me.IsPostBack = False Then
                Else
                    If dtDateFrom.Value >= CDate("2000-1-1") And dtDateTo.Value >= CDate("2000-1-1") Then

                        ' The three code columns come first because WMSKucunNew0827 adds them
                        ' first. The six display columns follow, and then three columns per day.
                        strExpendFee = "客户编号[0/0],仓库编号[0/0],货物编号[0/0],操作仓库[2500/0],客户[2500/0],货物名称[2000/0],物料代码[1000/0],货物型号[2000/0],包装方式[1000/0]"
                        ' Adding 1 makes the count inclusive of both ends. A range from the 1st to
                        ' the 7th stores 7.
                        Me.lDay = Me.G_objService.DB_MyDate(dtDateTo.Value).Subtract(Me.G_objService.DB_MyDate(dtDateFrom.Value)).Days + 1
                        For I = 0 To Me.G_objService.DB_MyDate(dtDateTo.Value).Subtract(Me.G_objService.DB_MyDate(dtDateFrom.Value)).Days
                            ' Each day gets three captions in the order in, out, balance. This
                            ' matches the three columns WMSKucunNew0827 adds for each day, so the
                            ' total stays 9 + 3 × days.
                            strExpendFee = strExpendFee & "," & Me.G_objService.SB_MyTrim(DateAdd(DateInterval.Day, I, Me.G_objService.DB_MyDate(dtDateFrom.Value))) & "进[500/0]"
                            strExpendFee = strExpendFee & "," & Me.G_objService.SB_MyTrim(DateAdd(DateInterval.Day, I, Me.G_objService.DB_MyDate(dtDateFrom.Value))) & "出[500/0]"
                            strExpendFee = strExpendFee & "," & Me.G_objService.SB_MyTrim(DateAdd(DateInterval.Day, I, Me.G_objService.DB_MyDate(dtDateFrom.Value))) & "库存[500/0]"
                        Next
                        Ctllistview1.CaptionString = strExpendFee
                    Else
                        Response.Write("<script>alert('请录入相关日期!');</script>")
                        ' Unlike mode 501, this path sets DoNewUpdate before leaving. The list
                        ' therefore still gets that value when the dates are missing.
                        Ctllistview1.DoNewUpdate = 544
                        Exit Sub
                    End If
                End If
        End Select


        Ctllistview1.IsSort = True
        ' The first request shows an empty list with Running off. Data is only produced on a
        ' postback, after the user has filled in the filters.
        If Me.IsPostBack = False Then
            Ctllistview1.Running = False
        Else
            Select Case nWeekIndex - 500
                Case 0
                    ' All three report calls pass CtlQuery1's SQL condition as strAttSQL along
                    ' with both date values, and hand the document's InnerXml to the list. If the
                    ' report table has no rows, MakeToXML leaves the document without a root
                    ' element.
                    Ctllistview1.SetData(WMSKucun(CtlQuery1.GetQrySQL, dtDateFrom.Value, dtDateTo.Value).InnerXml, False)
                Case 1
                    Ctllistview1.SetData(WMSKucunNew(CtlQuery1.GetQrySQL, dtDateFrom.Value, dtDateTo.Value).InnerXml, False)

                Case 2
                    Ctllistview1.SetData(WMSKucunNew0827(CtlQuery1.GetQrySQL, dtDateFrom.Value, dtDateTo.Value).InnerXml, False)
                    ' The two extra buttons are added only in mode 502, and only after its data
                    ' has been set.
                    Ctllistview1.AddBtn("跳转仓储模版", "跳转仓储模版", "OnMTFeeGroup()", True, 70, False)
                    Ctllistview1.AddBtn("生成客户仓储费", "生成客户仓储费", "OnMakeFeeALL()", True, 70, False)
            End Select
        End If
        Ctllistview1.DoNewUpdate = 544

    End Sub
    ''' <summary>
    ''' Lists remaining stock per warehouse, customer, item, customer order code and inbound date.
    ''' It takes confirmed inbound totals and subtracts outbound totals for the same warehouse,
    ''' customer and item within the date range. Each kept row gets material and package details and
    ''' a prorated weight. Rows with nothing left are dropped.
    ''' </summary>
    Private Function WMSKucun(ByVal strAttSQL As String, ByVal strDateFrom As Date, ByVal strDateTo As Date) As XmlDocument
        Dim xmlDST As New XmlDocument
        Dim dsData As DataTable = New DataTable
        Dim rsData As ADODB.Recordset
        Dim rsServer1 As ADODB.Recordset
        Dim strSQL As String
        Dim strSQL1 As String
        Dim strSQL2 As String
        Dim strSQL3 As String
        Dim rsKC As ADODB.Recordset
        Dim strKCSQL As String
        Dim strKCStr As String = ""
        Dim strSKSrting As String = ""
        Dim strKDStr As String = ""
        Dim strKCCs As String = ""
        Dim nKCTl As Decimal
        Dim objMTMaterial As Fennoza.AWWMSMain.MTMaterial
        Dim objWMSMTPackage As Fennoza.AWWMSMain.WMSMTPackage
        Dim drAdd As DataRow
        Dim strOutInventoryQty As Decimal = 0
        Dim strOutInventoryPkgQty As Decimal = 0
        Dim strOutItemTolWt As Decimal = 0
        Dim strInInventoryQty As Decimal = 0
        Dim strInInventoryPkgQty As Decimal = 0
        Dim nOutLeft As Decimal = 0

        ' The twelve columns are in the order that case 0 in Page_Load expects for its captions.
        dsData.Columns.Add("操作仓库", System.Type.GetType("System.String"))
        dsData.Columns.Add("客户", System.Type.GetType("System.String"))
        dsData.Columns.Add("客户订单号", System.Type.GetType("System.String"))
        dsData.Columns.Add("货物名称", System.Type.GetType("System.String"))
        dsData.Columns.Add("物料代码", System.Type.GetType("System.String"))
        dsData.Columns.Add("货物型号", System.Type.GetType("System.String"))
        dsData.Columns.Add("包装方式", System.Type.GetType("System.String"))
        dsData.Columns.Add("总重量", System.Type.GetType("System.Decimal"))
        dsData.Columns.Add("库存PCS", System.Type.GetType("System.Decimal"))
        dsData.Columns.Add("入库日期", System.Type.GetType("System.String"))
        dsData.Columns.Add("库存日期", System.Type.GetType("System.String"))
        dsData.Columns.Add("在库天数", System.Type.GetType("System.String"))
        Dim rsKC1 As ADODB.Recordset
        Dim strKCSQL1 As String
        Dim strKCStr1 As String
        Dim strWareHouseNo As String = ""
        Dim strInCustomerNo As String = ""
        Dim strInItemCargoNo As String = ""


        ' One material object and one package object are reused for every row. LoadFromDB reloads
        ' them per item, so their properties always describe the item loaded most recently.
        objMTMaterial = New Fennoza.AWWMSMain.MTMaterial
        objMTMaterial.SetService(Me.G_objService)

        objWMSMTPackage = New Fennoza.AWWMSMain.WMSMTPackage
        objWMSMTPackage.SetService(Me.G_objService)

        ' The main query groups confirmed inbound lines by warehouse, customer, item, customer
        ' order code and inbound date. One warehouse, customer and item key can therefore produce
        ' several rows. The *= joins are SQL Server's older left outer join form, so a missing
        ' warehouse or customer name does not drop a row. The item join is inner, so lines whose
        ' item has no MTMaterial record are left out.
        strSQL = "Select WMSInMain.WareHouseNo,WMSInMStkN.objectnamec as WareHouseNamec,WMSInMain.InCustomerNo,WMSInMain.CustomerCode,WMSInMain.InMainDate,InCustomerNo.ObjectnameC as CustomernameC,InItemCargoNo,WMSItCNo.MaterialNameC,Sum(InItemQty) As InInventoryQty,Sum(InPackageQty) As InInventoryPkgQty,Sum(WMSInItem.InItemTolWt) As InInItemTolWt "
        strSQL = strSQL & " from WMSInMain,WMSInItem,MTObject As WMSInMStkN,MTObject As InCustomerNo, MTMaterial As WMSItCNo "
        strSQL = strSQL & " Where WMSInMain.InMainID=WMSInItem.InMainID and WMSInMain.confirmflag=1 And WMSInMain.WareHouseNo *= WMSInMStkN.ObjectNo And WMSInMain.InCustomerNo *= InCustomerNo.ObjectNo And WMSInItem.InItemCargoNo = WMSItCNo.MaterialNo "
        strSQL1 = ""
        ' Filters come straight from the page controls, with single quotes doubled. The CtlQuery1
        ' condition in strAttSQL is not added to this query. Only the order-bill lookups further
        ' down use it.
        If Me.mtCustomerNo.Value <> "" Then
            strSQL = strSQL & " and WMSInMain.InCustomerNo='" & Replace(Me.mtCustomerNo.Value, "'", "''") & "'"
        End If
        If Me.mtWareHouseNo.Value <> "" Then
            strSQL = strSQL & " and WMSInMain.WareHouseNo='" & Replace(Me.mtWareHouseNo.Value, "'", "''") & "'"
        End If
        If Me.mtItemCargoNo.Value <> "" Then
            strSQL = strSQL & " and WMSInItem.InItemCargoNo='" & Replace(Me.mtItemCargoNo.Value, "'", "''") & "'"
        End If
        If Me.txtMaterialNameC.Value <> "" Then
            strSQL = strSQL & " and WMSItCNo.MaterialNameC like '%" & Replace(Me.txtMaterialNameC.Value, "'", "''") & "%'"
        End If
        If Me.txtItemStyleNo.Value <> "" Then
            strSQL = strSQL & " and WMSInItem.InItemStyleNo='" & Replace(Me.txtItemStyleNo.Value, "'", "''") & "'"
        End If

        ' There are four date cases. With both dates, inbound dates must fall inside the range.
        ' With only the start, they must be on or after it. With only the end, they must be on or
        ' before it. With neither, no date condition is added. For example, a start of 1999-12-31
        ' counts as missing, so only the end date limits the query.
        If strDateFrom >= CDate("2000-1-1") And strDateTo >= CDate("2000-1-1") Then
            strSQL = Me.G_objService.SB_AddSQLString(strSQL, " and WMSInMain.InMainDate>='" & Me.G_objService.DB_MyDate(strDateFrom) & "' and WMSInMain.InMainDate<='" & Me.G_objService.DB_MyDate(strDateTo) & "'")
        Else
            If strDateFrom >= CDate("2000-1-1") And strDateTo < CDate("2000-1-1") Then
                strSQL = Me.G_objService.SB_AddSQLString(strSQL, " and WMSInMain.InMainDate>='" & Me.G_objService.DB_MyDate(strDateFrom) & "'")
            Else
                If strDateFrom < CDate("2000-1-1") And strDateTo >= CDate("2000-1-1") Then
                    strSQL = Me.G_objService.SB_AddSQLString(strSQL, " and WMSInMain.InMainDate<='" & Me.G_objService.DB_MyDate(strDateTo) & "'")
                End If
            End If
        End If
        ' Ordering by warehouse, customer and item puts all rows of one key next to each other.
        ' The repeated-key check further down relies on this.
        strSQL = strSQL & " Group By WMSInMain.WareHouseNo,WMSInMStkN.objectnamec,WMSInMain.InCustomerNo,InCustomerNo.ObjectnameC,InItemCargoNo,WMSItCNo.MaterialNameC,WMSInMain.CustomerCode,WMSInMain.InMainDate "
        strSQL = strSQL & " order by WMSInMain.WareHouseNo,InCustomerNo,InItemCargoNo  "
        rsData = Me.G_objService.DB_ExecSelectSQL(strSQL, False)
        While Not rsData.EOF
            ' This variable holds the group's summed inbound weight. The other two hold the
            ' group's summed inbound pieces and packages.
            strOutItemTolWt = Me.G_objService.SB_MyVal(rsData.Fields("InInItemTolWt").Value)
            strInInventoryQty = Me.G_objService.SB_MyVal(rsData.Fields("InInventoryQty").Value)
            strInInventoryPkgQty = Me.G_objService.SB_MyVal(rsData.Fields("InInventoryPkgQty").Value)
            If strDateFrom >= CDate("2000-1-1") And strDateTo >= CDate("2000-1-1") Then
                ' The outbound total uses the same four date cases as the inbound query and is
                ' keyed by this row's warehouse, customer and item. Outbound documents are not
                ' filtered on a confirm flag.
                strKCSQL = "Select Sum(OutItemQty) As OutInventoryQty,Sum(OutPackageQty) As OutInventoryPkgQty from WMSOutMain,WMSOutItem Where WMSOutMain.OutMainID=WMSOutItem.OutMainID and WMSOutMain.OutMainDate>='" & Me.G_objService.DB_MyDate(strDateFrom) & "' and WMSOutMain.OutMainDate<='" & Me.G_objService.DB_MyDate(strDateTo) & "' and WareHouseNo='" & SQLValue(rsData.Fields("WareHouseNo").Value) & "' and OutCustomerNo='" & SQLValue(rsData.Fields("InCustomerNo").Value) & "' and OutItemCargoNo='" & SQLValue(rsData.Fields("InItemCargoNo").Value) & "'"
            Else
                If strDateFrom >= CDate("2000-1-1") And strDateTo < CDate("2000-1-1") Then
                    strKCSQL = "Select Sum(OutItemQty) As OutInventoryQty,Sum(OutPackageQty) As OutInventoryPkgQty from WMSOutMain,WMSOutItem Where WMSOutMain.OutMainID=WMSOutItem.OutMainID and WMSOutMain.OutMainDate>='" & Me.G_objService.DB_MyDate(strDateFrom) & "' and WareHouseNo='" & SQLValue(rsData.Fields("WareHouseNo").Value) & "' and OutCustomerNo='" & SQLValue(rsData.Fields("InCustomerNo").Value) & "' and OutItemCargoNo='" & SQLValue(rsData.Fields("InItemCargoNo").Value) & "'"
                Else
                    If strDateFrom < CDate("2000-1-1") And strDateTo >= CDate("2000-1-1") Then
                        strKCSQL = "Select Sum(OutItemQty) As OutInventoryQty,Sum(OutPackageQty) As OutInventoryPkgQty from WMSOutMain,WMSOutItem Where WMSOutMain.OutMainID=WMSOutItem.OutMainID and WMSOutMain.OutMainDate<='" & Me.G_objService.DB_MyDate(strDateTo) & "' and WareHouseNo='" & SQLValue(rsData.Fields("WareHouseNo").Value) & "' and OutCustomerNo='" & SQLValue(rsData.Fields("InCustomerNo").Value) & "' and OutItemCargoNo='" & SQLValue(rsData.Fields("InItemCargoNo").Value) & "'"
                    Else
                        strKCSQL = "Select Sum(OutItemQty) As OutInventoryQty,Sum(OutPackageQty) As OutInventoryPkgQty from WMSOutMain,WMSOutItem Where WMSOutMain.OutMainID=WMSOutItem.OutMainID and WareHouseNo='" & SQLValue(rsData.Fields("WareHouseNo").Value) & "' and OutCustomerNo='" & SQLValue(rsData.Fields("InCustomerNo").Value) & "' and OutItemCargoNo='" & SQLValue(rsData.Fields("InItemCargoNo").Value) & "'"
                    End If
                End If
            End If
            rsServer1 = Me.G_objService.DB_ExecSelectSQL(strKCSQL, False)
            ' An aggregate without GROUP BY returns one row even when nothing matches. The
            ' outbound fields can therefore be NULL here, rather than the recordset being at EOF.
            If rsServer1.EOF = False Then
                strOutInventoryQty = Me.G_objService.SB_MyVal(rsServer1.Fields("OutInventoryQty").Value)
                strOutInventoryPkgQty = Me.G_objService.SB_MyVal(rsServer1.Fields("OutInventoryPkgQty").Value)
            Else
                strOutInventoryQty = 0
                strOutInventoryPkgQty = 0
            End If
            ' Outbound quantity is subtracted from the first row of a run of the same key, and any
            ' outbound left over is carried to the next rows of that key. For example, inbound
            ' rows of 100 and 50 with 30 out show 70 and 50. With rows of 20 and 50 and 30 out,
            ' the first row gives -10 and is skipped, and the second row shows 40.
            If strWareHouseNo = Me.G_objService.SB_MyTrim(rsData.Fields("WareHouseNo").Value) And strInCustomerNo = Me.G_objService.SB_MyTrim(rsData.Fields("InCustomerNo").Value) And strInItemCargoNo = Me.G_objService.SB_MyTrim(rsData.Fields("InItemCargoNo").Value) Then
                strOutInventoryQty = nOutLeft
                strOutInventoryPkgQty = 0
            End If
            nOutLeft = strOutInventoryQty - strInInventoryQty
            If nOutLeft < 0 Then nOutLeft = 0
            strWareHouseNo = Me.G_objService.SB_MyTrim(rsData.Fields("WareHouseNo").Value)
            strInCustomerNo = Me.G_objService.SB_MyTrim(rsData.Fields("InCustomerNo").Value)
            strInItemCargoNo = Me.G_objService.SB_MyTrim(rsData.Fields("InItemCargoNo").Value)
            ' Rows whose remaining quantity is zero or negative are omitted from the report.
            If (strInInventoryQty - strOutInventoryQty) > 0 Then
                drAdd = dsData.NewRow
                drAdd("操作仓库") = Me.G_objService.SB_MyTrim(rsData.Fields("WareHouseNamec").Value)
                drAdd("客户") = Me.G_objService.SB_MyTrim(rsData.Fields("CustomernameC").Value)
                objMTMaterial.LoadFromDB(Me.G_objService.SB_MyTrim(rsData.Fields("InItemCargoNo").Value))
                objWMSMTPackage.LoadFromDB(objMTMaterial.WMSPackageID)
                drAdd("客户订单号") = Me.G_objService.SB_MyTrim(rsData.Fields("CustomerCode").Value)
                drAdd("货物名称") = objMTMaterial.MaterialNameC
                drAdd("物料代码") = objMTMaterial.CargoCodeNo
                drAdd("货物型号") = objMTMaterial.CargoStyleNo
                drAdd("包装方式") = objWMSMTPackage.PackageStyle
                ' Weight is prorated by the share of pieces still held. With 100 pieces in, 40 out
                ' and 500 total weight, the row shows 60 / 100 × 500 = 300.
                drAdd("总重量") = ((strInInventoryQty - strOutInventoryQty) / strInInventoryQty) * strOutItemTolWt
                drAdd("库存PCS") = strInInventoryQty - strOutInventoryQty
                strSKSrting = "Select SvcOrderBill.orderBillCode "
                strSKSrting = strSKSrting & " from WMSInMain,WMSInItem,MTObject As WMSInMStkN,MTObject As InCustomerNo, MTMaterial As WMSItCNo,SvcOrderBill "
                strSKSrting = strSKSrting & " Where (WMSInItem.InItemQty-WMSInItem.InItemOutQty)>0 and WMSInMain.OrderBillID>0 and WMSInMain.OrderBillID=SvcOrderBill.OrderBillID and WMSInMain.InMainID=WMSInItem.InMainID and WMSInMain.confirmflag=1 And WMSInMain.WareHouseNo *= WMSInMStkN.ObjectNo And WMSInMain.InCustomerNo *= InCustomerNo.ObjectNo And WMSInItem.InItemCargoNo *= WMSItCNo.MaterialNo "
                strSKSrting = strSKSrting & " and WMSInMain.WareHouseNo='" & SQLValue(rsData.Fields("WareHouseNo").Value) & "' and WMSInMain.InCustomerNo='" & SQLValue(rsData.Fields("InCustomerNo").Value) & "' and WMSInItem.InItemCargoNo='" & SQLValue(rsData.Fields("InItemCargoNo").Value) & "' "
                strSKSrting = Me.G_objService.SB_AddSQLString(strSKSrting, strAttSQL)
                If strDateFrom >= CDate("2000-1-1") And strDateTo >= CDate("2000-1-1") Then
                    strSKSrting = Me.G_objService.SB_AddSQLString(strSKSrting, " and WMSInMain.InMainDate>='" & Me.G_objService.DB_MyDate(strDateFrom) & "' and WMSInMain.InMainDate<='" & Me.G_objService.DB_MyDate(strDateTo) & "'")
                Else
                    If strDateFrom >= CDate("2000-1-1") And strDateTo < CDate("2000-1-1") Then
                        strSKSrting = Me.G_objService.SB_AddSQLString(strSKSrting, " and WMSInMain.InMainDate>='" & Me.G_objService.DB_MyDate(strDateFrom) & "'")
                    Else
                        If strDateFrom < CDate("2000-1-1") And strDateTo >= CDate("2000-1-1") Then
                            strSKSrting = Me.G_objService.SB_AddSQLString(strSKSrting, " and WMSInMain.InMainDate<='" & Me.G_objService.DB_MyDate(strDateTo) & "'")
                        End If
                    End If
                End If
                rsKC = Me.G_objService.DB_ExecSelectSQL(strSKSrting, False)
                strSKSrting = ""
                While rsKC.EOF = False
                    strSKSrting = Me.G_objService.SB_MyTrim(rsKC.Fields("orderBillCode").Value) & " " & strSKSrting
                    rsKC.MoveNext()
                End While
                If strSKSrting = "" Then
                    strSKSrting = "Select WMSInPreMain.InPreMainFlowNo "
                    strSKSrting = strSKSrting & " from WMSInMain,WMSInItem,MTObject As WMSInMStkN,MTObject As InCustomerNo, MTMaterial As WMSItCNo,WMSInPreMain "
                    strSKSrting = strSKSrting & " Where (WMSInItem.InItemQty-WMSInItem.InItemOutQty)>0  and WMSInPreMain.InMainID=WMSInMain.InMainID and WMSInMain.InMainID=WMSInItem.InMainID and WMSInMain.confirmflag=1 And WMSInMain.WareHouseNo *= WMSInMStkN.ObjectNo And WMSInMain.InCustomerNo *= InCustomerNo.ObjectNo And WMSInItem.InItemCargoNo *= WMSItCNo.MaterialNo "
                    strSKSrting = strSKSrting & " and WMSInMain.WareHouseNo='" & SQLValue(rsData.Fields("WareHouseNo").Value) & "' and WMSInMain.InCustomerNo='" & SQLValue(rsData.Fields("InCustomerNo").Value) & "' and WMSInItem.InItemCargoNo='" & SQLValue(rsData.Fields("InItemCargoNo").Value) & "' "
                    strSKSrting = Me.G_objService.SB_AddSQLString(strSKSrting, strAttSQL)
                    If strDateFrom >= CDate("2000-1-1") And strDateTo >= CDate("2000-1-1") Then
                        strSKSrting = Me.G_objService.SB_AddSQLString(strSKSrting, " and WMSInMain.InMainDate>='" & Me.G_objService.DB_MyDate(strDateFrom) & "' and WMSInMain.InMainDate<='" & Me.G_objService.DB_MyDate(strDateTo) & "'")
                    Else
                        If strDateFrom >= CDate("2000-1-1") And strDateTo < CDate("2000-1-1") Then
                            strSKSrting = Me.G_objService.SB_AddSQLString(strSKSrting, " and WMSInMain.InMainDate>='" & Me.G_objService.DB_MyDate(strDateFrom) & "'")
                        Else
                            If strDateFrom < CDate("2000-1-1") And strDateTo >= CDate("2000-1-1") Then
                                strSKSrting = Me.G_objService.SB_AddSQLString(strSKSrting, " and WMSInMain.InMainDate<='" & Me.G_objService.DB_MyDate(strDateTo) & "'")
                            End If
                        End If
                    End If
                    rsKC = Me.G_objService.DB_ExecSelectSQL(strSKSrting, False)
                    strSKSrting = ""
                    While rsKC.EOF = False
                        strSKSrting = Me.G_objService.SB_MyTrim(rsKC.Fields("InPreMainFlowNo").Value) & " " & strSKSrting
                        rsKC.MoveNext()
                    End While
                End If
                ' The inbound date is this group's own InMainDate, because the main query groups
                ' by that date.
                drAdd("入库日期") = Me.G_objService.SB_MyTrim(rsData.Fields("InMainDate").Value)
                ' When no end date was entered this cell stays DBNull. MakeToXML then turns it
                ' into whatever SB_MyTrim gives for a null value.
                If strDateTo >= CDate("2000-1-1") Then
                    drAdd("库存日期") = Me.G_objService.DB_MyDate(strDateTo)
                End If
                ' Days held run from this group's inbound date to the end date. For example, an
                ' inbound date of the 3rd and an end date of the 10th gives 7. Without an end date
                ' the cell stays DBNull.
                If strDateTo >= CDate("2000-1-1") Then
                    drAdd("在库天数") = DateDiff("d", Me.G_objService.DB_MyDate(Me.G_objService.SB_MyTrim(rsData.Fields("InMainDate").Value)), Me.G_objService.DB_MyDate(strDateTo))
                End If
                strSKSrting = ""
                ' This remembers the key of the row just kept, for the repeated-key check on the
                ' next record.
                strWareHouseNo = Me.G_objService.SB_MyTrim(rsData.Fields("WareHouseNo").Value)
                strInCustomerNo = Me.G_objService.SB_MyTrim(rsData.Fields("InCustomerNo").Value)
                strInItemCargoNo = Me.G_objService.SB_MyTrim(rsData.Fields("InItemCargoNo").Value)
                dsData.Rows.Add(drAdd)
            End If
            rsData.MoveNext()

        End While
        rsData.Close()
        MakeToXML(xmlDST, dsData, False)
        Return xmlDST
    End Function


    ''' <summary>
    ''' Builds a daily ledger with one row per grouped inbound record and one column per day. For
    ''' each day it runs three queries, for the day's inbound, the day's outbound for the row's key,
    ''' and the balance up to that day. It writes the three numbers into one cell as
    ''' "in/out/balance". When nothing matches, it returns a single placeholder row so the date
    ''' columns still appear.
    ''' </summary>
    Private Function WMSKucunNew(ByVal strAttSQL As String, ByVal strDateFrom As Date, ByVal strDateTo As Date) As XmlDocument
        '库存柱流水账
        Dim xmlDST As New XmlDocument
        Dim dsData As DataTable = New DataTable
        Dim rsData As ADODB.Recordset
        Dim rsServer1 As ADODB.Recordset
        Dim rsServerKC As ADODB.Recordset
        Dim rsServer3 As ADODB.Recordset
        Dim strSQL As String
        Dim strKCSQL As String
        Dim strKCSQL1 As String
        Dim strKCSqlLast As String
        Dim nKCInventoryQty As Decimal
        Dim LT As Integer
        Dim nInventoryQty As Decimal = 0
        Dim nOutInventoryQty As Decimal = 0
        Dim nKCInventoryQty1 As Decimal = 0
        Dim nDueDDate As Date
        Dim nDueDateAdd1 As Date
        Dim objMTMaterial As Fennoza.AWWMSMain.MTMaterial
        Dim objWMSMTPackage As Fennoza.AWWMSMain.WMSMTPackage
        Dim drAdd As DataRow

        Dim lNumber As Integer
        dsData.Columns.Add("操作仓库", System.Type.GetType("System.String"))
        dsData.Columns.Add("客户", System.Type.GetType("System.String"))
        dsData.Columns.Add("客户订单号", System.Type.GetType("System.String"))
        dsData.Columns.Add("货物名称", System.Type.GetType("System.String"))
        dsData.Columns.Add("物料代码", System.Type.GetType("System.String"))
        dsData.Columns.Add("货物型号", System.Type.GetType("System.String"))
        dsData.Columns.Add("包装方式", System.Type.GetType("System.String"))
        lNumber = 1
        ' There is one text column per day, named with SB_MyTrim of the date. These names match
        ' the captions case 1 builds in Page_Load and are also the keys the cells are written
        ' under later on.
        For LT = 0 To Me.G_objService.DB_MyDate(strDateTo).Subtract(Me.G_objService.DB_MyDate(strDateFrom)).Days
            dsData.Columns.Add(Me.G_objService.SB_MyTrim(DateAdd(DateInterval.Day, LT, Me.G_objService.DB_MyDate(strDateFrom))), System.Type.GetType("System.String"))
        Next

        strSQL = ""
        strKCSQL = ""
        strKCSqlLast = ""
        strKCSQL1 = ""
        strKCSQL = ""
        LT = 0
        nInventoryQty = 0
        nOutInventoryQty = 0
        nDueDDate = CDate("1900-1-1")
        nDueDateAdd1 = CDate("1900-1-1")
        nKCInventoryQty = 0

        objMTMaterial = New Fennoza.AWWMSMain.MTMaterial
        objMTMaterial.SetService(Me.G_objService)

        objWMSMTPackage = New Fennoza.AWWMSMain.WMSMTPackage
        objWMSMTPackage.SetService(Me.G_objService)

        ' The grouping is the same as in WMSKucun, so a key can yield several rows, one per
        ' customer order code and inbound date. Here the CtlQuery1 condition is applied. A date
        ' condition is added only when both dates are entered, which Page_Load already requires in
        ' this mode.
        strSQL = "Select WMSInMain.WareHouseNo,WMSInMStkN.objectnamec as WareHouseNamec,WMSInMain.InCustomerNo,WMSInMain.CustomerCode,WMSInMain.InMainDate,InCustomerNo.ObjectnameC as CustomernameC,InItemCargoNo,WMSItCNo.MaterialNameC,Sum(InItemQty) As InInventoryQty,Sum(InPackageQty) As InInventoryPkgQty "
        strSQL = strSQL & " from WMSInMain,WMSInItem,MTObject As WMSInMStkN,MTObject As InCustomerNo, MTMaterial As WMSItCNo "
        strSQL = strSQL & " Where WMSInMain.InMainID=WMSInItem.InMainID and WMSInMain.confirmflag=1 And WMSInMain.WareHouseNo *= WMSInMStkN.ObjectNo And WMSInMain.InCustomerNo *= InCustomerNo.ObjectNo And WMSInItem.InItemCargoNo *= WMSItCNo.MaterialNo "
        strSQL = Me.G_objService.SB_AddSQLString(strSQL, strAttSQL)
        If strDateFrom >= CDate("2000-1-1") And strDateTo >= CDate("2000-1-1") Then
            strSQL = Me.G_objService.SB_AddSQLString(strSQL, " and WMSInMain.InMainDate>='" & Me.G_objService.DB_MyDate(strDateFrom) & "' and WMSInMain.InMainDate<='" & Me.G_objService.DB_MyDate(strDateTo) & "'")
        End If


        strSQL = strSQL & " Group By WMSInMain.WareHouseNo,WMSInMStkN.objectnamec,WMSInMain.InCustomerNo,InCustomerNo.ObjectnameC,InItemCargoNo,WMSItCNo.MaterialNameC,WMSInMain.CustomerCode,WMSInMain.InMainDate "
        strSQL = strSQL & " order by WMSInMain.WareHouseNo,InCustomerNo,InItemCargoNo  "
        rsData = Me.G_objService.DB_ExecSelectSQL(strSQL, False)
        If rsData.EOF = False Then
            While rsData.EOF = False

                drAdd = dsData.NewRow

                drAdd("操作仓库") = Me.G_objService.SB_MyTrim(rsData.Fields("WareHouseNamec").Value)
                drAdd("客户") = Me.G_objService.SB_MyTrim(rsData.Fields("CustomernameC").Value)

                objMTMaterial.LoadFromDB(Me.G_objService.SB_MyTrim(rsData.Fields("InItemCargoNo").Value))
                objWMSMTPackage.LoadFromDB(objMTMaterial.WMSPackageID)

                drAdd("客户订单号") = Me.G_objService.SB_MyTrim(rsData.Fields("CustomerCode").Value)
                drAdd("货物名称") = objMTMaterial.MaterialNameC
                drAdd("物料代码") = objMTMaterial.CargoCodeNo
                drAdd("货物型号") = objMTMaterial.CargoStyleNo
                drAdd("包装方式") = objWMSMTPackage.PackageStyle
                ' This nested loop runs three queries per row per day. For example, 10 rows over 7
                ' days make 210 database round trips, so long ranges grow cost quickly.
                For LT = 0 To Me.G_objService.DB_MyDate(strDateTo).Subtract(Me.G_objService.DB_MyDate(strDateFrom)).Days

                    ' Each day is the half-open window from the day up to, but not including, the
                    ' next day. Timestamps later in the day are therefore still counted.
                    nDueDDate = DateAdd(DateInterval.Day, LT, Me.G_objService.DB_MyDate(strDateFrom))
                    nDueDateAdd1 = DateAdd(DateInterval.Day, LT + 1, Me.G_objService.DB_MyDate(strDateFrom))

                    ' This inbound query is limited by strAttSQL, the confirm flag, the day and
                    ' the current row's warehouse, customer and item. It is grouped by that key
                    ' only, so it returns at most one group.
                    strKCSQL = "Select Sum(InItemQty) As InInventoryQty,Sum(InPackageQty) As InInventoryPkgQty "
                    strKCSQL = strKCSQL & " from WMSInMain,WMSInItem,MTObject As WMSInMStkN,MTObject As InCustomerNo, MTMaterial As WMSItCNo "
                    strKCSQL = strKCSQL & " Where WMSInMain.InMainID=WMSInItem.InMainID and WMSInMain.confirmflag=1 And WMSInMain.WareHouseNo *= WMSInMStkN.ObjectNo And WMSInMain.InCustomerNo *= InCustomerNo.ObjectNo And WMSInItem.InItemCargoNo *= WMSItCNo.MaterialNo "
                    strKCSQL = Me.G_objService.SB_AddSQLString(strKCSQL, strAttSQL)
                    strKCSQL = Me.G_objService.SB_AddSQLString(strKCSQL, " and WMSInMain.WareHouseNo='" & SQLValue(rsData.Fields("WareHouseNo").Value) & "' and WMSInMain.InCustomerNo='" & SQLValue(rsData.Fields("InCustomerNo").Value) & "' and WMSInItem.InItemCargoNo='" & SQLValue(rsData.Fields("InItemCargoNo").Value) & "'")

                    strKCSQL = Me.G_objService.SB_AddSQLString(strKCSQL, " and WMSInMain.InMainDate>='" & Me.G_objService.DB_MyDate(nDueDDate) & "' and WMSInMain.InMainDate<'" & Me.G_objService.DB_MyDate(nDueDateAdd1) & "'")

                    strKCSQL = strKCSQL & " Group By WMSInMain.WareHouseNo,WMSInMStkN.objectnamec,WMSInMain.InCustomerNo,InCustomerNo.ObjectnameC,InItemCargoNo,WMSItCNo.MaterialNameC "
                    strKCSQL = strKCSQL & " order by WMSInMain.WareHouseNo,InCustomerNo,InItemCargoNo  "

                    rsServerKC = Me.G_objService.DB_ExecSelectSQL(strKCSQL, False)
                    If rsServerKC.EOF = False Then
                        ' If no inbound group exists for the day, the in figure is 0.
                        nInventoryQty = Me.G_objService.SB_MyVal(rsServerKC.Fields("InInventoryQty").Value)
                        nKCInventoryQty1 = Me.G_objService.SB_MyVal(rsServerKC.Fields("InInventoryPkgQty").Value)
                    Else
                        nInventoryQty = 0
                        nKCInventoryQty1 = 0
                    End If

                    ' The day's outbound total is limited to this row's warehouse, customer and
                    ' item, using the same half-open day window.
                    strKCSQL1 = "Select Sum(OutItemQty) As OutInventoryQty,Sum(OutPackageQty) As OutInventoryPkgQty from WMSOutMain,WMSOutItem Where WMSOutMain.OutMainID=WMSOutItem.OutMainID and WMSOutMain.OutMainDate>='" & Me.G_objService.DB_MyDate(nDueDDate) & "' and WMSOutMain.OutMainDate<'" & Me.G_objService.DB_MyDate(nDueDateAdd1) & "' and WareHouseNo='" & SQLValue(rsData.Fields("WareHouseNo").Value) & "' and OutCustomerNo='" & SQLValue(rsData.Fields("InCustomerNo").Value) & "' and OutItemCargoNo='" & SQLValue(rsData.Fields("InItemCargoNo").Value) & "'"
                    rsServer1 = Me.G_objService.DB_ExecSelectSQL(strKCSQL1, False)
                    If rsServer1.EOF = False Then
                        nOutInventoryQty = Me.G_objService.SB_MyVal(rsServer1.Fields("OutInventoryQty").Value)
                        nKCInventoryQty = Me.G_objService.SB_MyVal(rsServer1.Fields("OutInventoryPkgQty").Value)
                    Else
                        nOutInventoryQty = 0
                        nKCInventoryQty = 0
                    End If

                    ' The balance is confirmed inbound for this key dated before the next day,
                    ' minus outbound for this key dated before the next day.
                    strKCSqlLast = "Select Sum(InItemQty) As KCInventoryQty from WMSInMain,WMSInItem Where WMSInMain.InMainID=WMSInItem.InMainID and WMSInMain.confirmflag=1 and  WareHouseNo='" & SQLValue(rsData.Fields("WareHouseNo").Value) & "' and InCustomerNo='" & SQLValue(rsData.Fields("InCustomerNo").Value) & "' and InItemCargoNo='" & SQLValue(rsData.Fields("InItemCargoNo").Value) & "'"
                    strKCSqlLast = Me.G_objService.SB_AddSQLString(strKCSqlLast, " and WMSInMain.InMainDate<'" & Me.G_objService.DB_MyDate(nDueDateAdd1) & "'")
                    rsServer3 = Me.G_objService.DB_ExecSelectSQL(strKCSqlLast, False)
                    If rsServer3.EOF = False Then
                        nKCInventoryQty1 = Me.G_objService.SB_MyVal(rsServer3.Fields("KCInventoryQty").Value)
                    Else
                        nKCInventoryQty1 = 0
                    End If
                    strKCSqlLast = "Select Sum(OutItemQty) As KCInventoryQty from WMSOutMain,WMSOutItem Where WMSOutMain.OutMainID=WMSOutItem.OutMainID and  WareHouseNo='" & SQLValue(rsData.Fields("WareHouseNo").Value) & "' and OutCustomerNo='" & SQLValue(rsData.Fields("InCustomerNo").Value) & "' and OutItemCargoNo='" & SQLValue(rsData.Fields("InItemCargoNo").Value) & "'"
                    strKCSqlLast = Me.G_objService.SB_AddSQLString(strKCSqlLast, " and WMSOutMain.OutMainDate<'" & Me.G_objService.DB_MyDate(nDueDateAdd1) & "'")
                    rsServer3 = Me.G_objService.DB_ExecSelectSQL(strKCSqlLast, False)
                    If rsServer3.EOF = False Then
                        nKCInventoryQty1 = nKCInventoryQty1 - Me.G_objService.SB_MyVal(rsServer3.Fields("KCInventoryQty").Value)
                    End If

                    ' The cell text joins the three figures with slashes. For example, 10 in, 4
                    ' out and a balance of 36 give "10/4/36".
                    drAdd(Me.G_objService.SB_MyTrim(DateAdd(DateInterval.Day, LT, Me.G_objService.DB_MyDate(strDateFrom)))) = Me.G_objService.SB_MyTrim(nInventoryQty) & "/" & Me.G_objService.SB_MyTrim(nOutInventoryQty) & "/" & Me.G_objService.SB_MyTrim(nKCInventoryQty1)
                Next
                dsData.Rows.Add(drAdd)
                rsData.MoveNext()
            End While
        Else
            ' MakeToXML emits nothing for an empty table, so one row with blank text columns and
            ' "0/0/0" in every day column is added to keep the list's layout.
            drAdd = dsData.NewRow
            drAdd("操作仓库") = ""
            drAdd("客户") = ""
            drAdd("客户订单号") = ""
            drAdd("货物名称") = ""
            drAdd("物料代码") = ""
            drAdd("货物型号") = ""
            drAdd("包装方式") = ""
            For LT = 0 To Me.G_objService.DB_MyDate(strDateTo).Subtract(Me.G_objService.DB_MyDate(strDateFrom)).Days
                drAdd(Me.G_objService.SB_MyTrim(DateAdd(DateInterval.Day, LT, Me.G_objService.DB_MyDate(strDateFrom)))) = "0/0/0"
            Next
            dsData.Rows.Add(drAdd)

        End If
        rsData.Close()
        MakeToXML(xmlDST, dsData, False)
        Return xmlDST
    End Function

    ''' <summary>
    ''' Builds one row per warehouse, customer and item, with in, out and balance columns for every
    ''' day in the range. A union query returns the inbound and outbound totals for each key and day
    ''' in date order. The loop walks these records, carries a running balance that starts from the
    ''' stock held before the range, and back-fills days without movement. A second pass then adds
    ''' keys that held stock before the range but had no movement in it, with flat balances.
    ''' </summary>
    Private Function WMSKucunNew0827(ByVal strAttSQL As String, ByVal strDateFrom As Date, ByVal strDateTo As Date) As XmlDocument
        '新库存柱流水账
        Dim xmlDST As New XmlDocument
        Dim drAdd As DataRow
        Dim rsData As ADODB.Recordset
        Dim rsKC As ADODB.Recordset
        Dim rsKC1 As ADODB.Recordset
        Dim strSQL As String
        Dim strSQL1 As String
        Dim strSQL2 As String
        Dim strSQL3 As String
        Dim strSQL4 As String
        Dim dDateFrom As Date = CDate("1900-1-1")
        Dim dDateAdd1 As Date = CDate("1900-1-1")
        Dim dWeekDate As Date
        Dim strWeekFront As String
        Dim strWeekAfter As String
        Dim strWareHouseNamec As String
        Dim strCustomernameC As String
        Dim strMaterialNameC As String
        Dim strInItemCargoNo As String
        Dim nInventoryQty As Integer = 0
        Dim nOutInventoryQty As Integer = 0
        Dim nKCInventoryQty As Integer
        Dim objMTMaterial As Fennoza.AWWMSMain.MTMaterial
        Dim objWMSMTPackage As Fennoza.AWWMSMain.WMSMTPackage
        Dim dsData As DataTable = New DataTable
        Dim strItemCargoNo As String
        Dim I As Integer

        Dim strDateFromin As Date
        Dim strDateFromout As Date
        Dim strDateFromkc As Date
        Dim strDateAdd1in As Date
        Dim strDateAdd1out As Date
        Dim strDateAdd1kc As Date
        ' The three code columns come first, then six display columns, then three columns per day.
        ' The day columns are named Year-Month-Day plus a suffix, without zero padding, so month 3
        ' day 5 gives "-3-5进" and not "-03-05进". The cell keys built later from GYear, GMonth and
        ' GDay follow the same unpadded form, so both must stay in step.
        dsData.Columns.Add("客户编号", System.Type.GetType("System.String"))
        dsData.Columns.Add("仓库编号", System.Type.GetType("System.String"))
        dsData.Columns.Add("货物编号", System.Type.GetType("System.String"))

        dsData.Columns.Add("操作仓库", System.Type.GetType("System.String"))
        dsData.Columns.Add("客户", System.Type.GetType("System.String"))
        dsData.Columns.Add("货物名称", System.Type.GetType("System.String"))
        dsData.Columns.Add("物料代码", System.Type.GetType("System.String"))
        dsData.Columns.Add("货物型号", System.Type.GetType("System.String"))
        dsData.Columns.Add("包装方式", System.Type.GetType("System.String"))
        I = 1
        For I = 0 To Me.G_objService.DB_MyDate(strDateTo).Subtract(Me.G_objService.DB_MyDate(strDateFrom)).Days
            dWeekDate = DateAdd(DateInterval.Day, I, Me.G_objService.DB_MyDate(strDateFrom))
            dsData.Columns.Add(Year(dWeekDate) & "-" & Month(dWeekDate) & "-" & Day(dWeekDate) & "进", System.Type.GetType("System.String"))
            dsData.Columns.Add(Year(dWeekDate) & "-" & Month(dWeekDate) & "-" & Day(dWeekDate) & "出", System.Type.GetType("System.String"))
            dsData.Columns.Add(Year(dWeekDate) & "-" & Month(dWeekDate) & "-" & Day(dWeekDate) & "库存", System.Type.GetType("System.String"))
        Next
        strSQL = "" : strSQL1 = "" : strSQL2 = "" : strSQL3 = "" : strItemCargoNo = "" : strSQL4 = ""
        nKCInventoryQty = 0
        nInventoryQty = 0
        nOutInventoryQty = 0
        objMTMaterial = New Fennoza.AWWMSMain.MTMaterial
        objMTMaterial.SetService(Me.G_objService)
        objWMSMTPackage = New Fennoza.AWWMSMain.WMSMTPackage
        objWMSMTPackage.SetService(Me.G_objService)
        ' The first half of the union gives confirmed inbound totals per key and day, with zeros
        ' in the outbound fields. The second half gives outbound totals with zeros in the inbound
        ' fields. The field names come from the first SELECT, so outbound records are also read
        ' through InCustomerNo and InItemCargoNo below.
        strSQL = " Select Year(InMainDate) as Gyear,Month(InMainDate)as GMonth,Day(InMainDate)as GDay,WMSInMain.WareHouseNo,WMSInMStkN.objectnamec as WareHouseNamec,WMSInMain.InCustomerNo,InCustomerNo.ObjectnameC as CustomernameC,InItemCargoNo,WMSItCNo.MaterialNameC,Sum(InItemQty) As InInventoryQty,Sum(InPackageQty) As InInventoryPkgQty ,0 As OutInventoryQty,0 As OutInventoryPkgQty "
        strSQL = strSQL & " from WMSInMain,WMSInItem,MTObject As WMSInMStkN,MTObject As InCustomerNo, MTMaterial As WMSItCNo "
        strSQL = strSQL & " Where WMSInMain.InMainID=WMSInItem.InMainID and WMSInMain.confirmflag=1 And WMSInMain.WareHouseNo *= WMSInMStkN.ObjectNo And WMSInMain.InCustomerNo *= InCustomerNo.ObjectNo And WMSInItem.InItemCargoNo = WMSItCNo.MaterialNo "


        If Me.mtCustomerNo.Value <> "" Then
            strSQL = strSQL & " and WMSInMain.InCustomerNo='" & Replace(Me.mtCustomerNo.Value, "'", "''") & "'"
        End If
        If Me.mtWareHouseNo.Value <> "" Then
            strSQL = strSQL & " and WMSInMain.WareHouseNo='" & Replace(Me.mtWareHouseNo.Value, "'", "''") & "'"
        End If
        If Me.txtMaterialNameC.Value <> "" Then
            strSQL = strSQL & " and WMSItCNo.MaterialNameC like '%" & Replace(Me.txtMaterialNameC.Value, "'", "''") & "%'"
        End If

        If Me.mtItemCargoNo.Value <> "" Then
            strSQL = strSQL & " and WMSInItem.InItemCargoNo='" & Replace(Me.mtItemCargoNo.Value, "'", "''") & "'"
        End If
        If Me.txtItemStyleNo.Value <> "" Then
            strSQL = strSQL & " and WMSInItem.InItemStyleNo='" & Replace(Me.txtItemStyleNo.Value, "'", "''") & "'"
        End If

        If strDateFrom >= CDate("2000-1-1") And strDateTo >= CDate("2000-1-1") Then
            ' The upper bound is the day after the end date, used exclusively, so the whole end
            ' day is included. The DateAdd result is joined in as the Date's default string rather
            ' than through DB_MyDate.
            strSQL = strSQL & " and WMSInMain.InMainDate>='" & Me.G_objService.DB_MyDate(strDateFrom) & "' and WMSInMain.InMainDate<'" & DateAdd(DateInterval.Day, 1, Me.G_objService.DB_MyDate(strDateTo)) & "'"
        End If

        strSQL = strSQL & " Group By WMSInMain.WareHouseNo,WMSInMStkN.objectnamec,WMSInMain.InCustomerNo,InCustomerNo.ObjectnameC,InItemCargoNo,WMSItCNo.MaterialNameC,Year(InMainDate),Month(InMainDate),Day(InMainDate)   "
        strSQL = strSQL & " union all "
        strSQL = strSQL & " Select Year(OutMainDate) as Gyear,Month(OutMainDate)as GMonth,Day(OutMainDate)as GDay,WMSOutMain.WareHouseNo,WMSOutMStkN.objectnamec as WareHouseNamec,WMSOutMain.OutCustomerNo,OutCustomerNo.ObjectnameC as CustomernameC,OutItemCargoNo,WMSItCNo.MaterialNameC,0 As InInventoryQty,0 As InInventoryPkgQty ,Sum(OutItemQty) As OutInventoryQty,Sum(OutPackageQty) As OutInventoryPkgQty"
        strSQL = strSQL & " from WMSOutMain,WMSOutItem,MTObject As WMSOutMStkN,MTObject As OutCustomerNo, MTMaterial As WMSItCNo "
        ' Outbound rows have no confirm-flag condition. They do need an MTMaterial record, because
        ' the item join here is inner.
        strSQL = strSQL & " Where WMSOutMain.OutMainID=WMSOutItem.OutMainID  And WMSOutMain.WareHouseNo *= WMSOutMStkN.ObjectNo And WMSOutMain.OutCustomerNo *= OutCustomerNo.ObjectNo And WMSOutItem.OutItemCargoNo = WMSItCNo.MaterialNo  "

        If Me.mtCustomerNo.Value <> "" Then
            strSQL = strSQL & " and WMSOutMain.OutCustomerNo='" & Replace(Me.mtCustomerNo.Value, "'", "''") & "'"
        End If
        If Me.mtWareHouseNo.Value <> "" Then
            strSQL = strSQL & " and WMSOutMain.WareHouseNo='" & Replace(Me.mtWareHouseNo.Value, "'", "''") & "'"
        End If
        If Me.txtMaterialNameC.Value <> "" Then
            strSQL = strSQL & " and WMSItCNo.MaterialNameC like '%" & Replace(Me.txtMaterialNameC.Value, "'", "''") & "%'"
        End If
        If Me.mtItemCargoNo.Value <> "" Then
            strSQL = strSQL & " and WMSOutItem.OutItemCargoNo='" & Replace(Me.mtItemCargoNo.Value, "'", "''") & "'"
        End If
        If Me.txtItemStyleNo.Value <> "" Then
            strSQL = strSQL & " and WMSOutItem.OutItemStyleNo='" & Replace(Me.txtItemStyleNo.Value, "'", "''") & "'"
        End If

        If strDateFrom >= CDate("2000-1-1") And strDateTo >= CDate("2000-1-1") Then
            strSQL = strSQL & " and WMSOutMain.OutMainDate>='" & Me.G_objService.DB_MyDate(strDateFrom) & "' and WMSOutMain.OutMainDate<'" & DateAdd(DateInterval.Day, 1, Me.G_objService.DB_MyDate(strDateTo)) & "'"
        End If

        strSQL = strSQL & " Group By WMSOutMain.WareHouseNo,WMSOutMStkN.objectnamec,WMSOutMain.OutCustomerNo,OutCustomerNo.ObjectnameC,OutItemCargoNo,WMSItCNo.MaterialNameC,Year(OutMainDate),Month(OutMainDate),Day(OutMainDate) "
        ' Records are sorted by warehouse name, customer name, item and date. All records of one
        ' key are therefore adjacent and ascend by day. An inbound and an outbound total on the
        ' same day arrive as two neighbouring records in no set order.
        strSQL = strSQL & " order by WareHouseNamec,CustomernameC,InItemCargoNo,Gyear,GMonth,GDay "

        rsData = Me.G_objService.DB_ExecSelectSQL(strSQL, False)
        ' When the union returns nothing, no row is built here. The table then holds only the rows
        ' the second pass adds.
        If rsData.EOF = False Then
            strWareHouseNamec = ""
            strCustomernameC = ""
            strMaterialNameC = ""
            strInItemCargoNo = ""
            strDateFromin = CDate("1900-1-1")


            Do While rsData.EOF = False
                ' Every record's warehouse, customer and item numbers are joined with "|" and
                ' appended in quotes with a trailing comma, repeats included. The string later
                ' becomes the NOT IN list for the second pass.
                strSQL3 = strSQL3 & "'" & SQLValue(Me.G_objService.SB_MyTrim(rsData.Fields("WareHouseNo").Value) & "|" & Me.G_objService.SB_MyTrim(rsData.Fields("InCustomerNo").Value) & "|" & Me.G_objService.SB_MyTrim(rsData.Fields("InItemCargoNo").Value)) & "'" & ","
                ' All three remembered keys are blank only for the very first record, which starts
                ' the first output row.
                If strWareHouseNamec = "" And strCustomernameC = "" And strInItemCargoNo = "" Then
                    nInventoryQty = 0
                    nOutInventoryQty = 0
                    drAdd = dsData.NewRow
                    drAdd("客户编号") = Me.G_objService.SB_MyTrim(rsData.Fields("InCustomerNo").Value)
                    drAdd("仓库编号") = Me.G_objService.SB_MyTrim(rsData.Fields("WareHouseNo").Value)
                    drAdd("货物编号") = Me.G_objService.SB_MyTrim(rsData.Fields("InItemCargoNo").Value)

                    drAdd("操作仓库") = Me.G_objService.SB_MyTrim(rsData.Fields("WareHouseNamec").Value)
                    drAdd("客户") = Me.G_objService.SB_MyTrim(rsData.Fields("CustomernameC").Value)
                    objMTMaterial.LoadFromDB(Me.G_objService.SB_MyTrim(rsData.Fields("InItemCargoNo").Value))
                    objWMSMTPackage.LoadFromDB(objMTMaterial.WMSPackageID)
                    drAdd("货物名称") = objMTMaterial.MaterialNameC
                    drAdd("物料代码") = objMTMaterial.CargoCodeNo
                    drAdd("货物型号") = objMTMaterial.CargoStyleNo
                    drAdd("包装方式") = objWMSMTPackage.PackageStyle

                    ' The opening balance is confirmed inbound for this key dated before the range
                    ' start, minus all outbound for the key before the start. For example, 120 in
                    ' and 30 out give 90.
                    strSQL4 = "Select Sum(InItemQty) As KCInventoryQty from WMSInMain,WMSInItem Where WMSInMain.InMainID=WMSInItem.InMainID and WMSInMain.confirmflag=1 and  WareHouseNo='" & SQLValue(rsData.Fields("WareHouseNo").Value) & "' and InCustomerNo='" & SQLValue(rsData.Fields("InCustomerNo").Value) & "' and InItemCargoNo='" & SQLValue(rsData.Fields("InItemCargoNo").Value) & "'"
                    strSQL4 = Me.G_objService.SB_AddSQLString(strSQL4, " and WMSInMain.InMainDate<'" & Me.G_objService.DB_MyDate(strDateFrom) & "'")
                    rsKC1 = Me.G_objService.DB_ExecSelectSQL(strSQL4, False)
                    If rsKC1.EOF = False Then
                        nKCInventoryQty = Me.G_objService.SB_MyVal(rsKC1.Fields("KCInventoryQty").Value)
                    Else
                        nKCInventoryQty = 0
                    End If
                    strSQL4 = "Select Sum(OutItemQty) As KCInventoryQty from WMSOutMain,WMSOutItem Where WMSOutMain.OutMainID=WMSOutItem.OutMainID and  WareHouseNo='" & SQLValue(rsData.Fields("WareHouseNo").Value) & "' and OutCustomerNo='" & SQLValue(rsData.Fields("InCustomerNo").Value) & "' and OutItemCargoNo='" & SQLValue(rsData.Fields("InItemCargoNo").Value) & "'"
                    strSQL4 = Me.G_objService.SB_AddSQLString(strSQL4, " and WMSOutMain.OutMainDate<'" & Me.G_objService.DB_MyDate(strDateFrom) & "'")
                    rsKC1 = Me.G_objService.DB_ExecSelectSQL(strSQL4, False)
                    If rsKC1.EOF = False Then
                        nKCInventoryQty = nKCInventoryQty - Me.G_objService.SB_MyVal(rsKC1.Fields("KCInventoryQty").Value)
                    Else
                        nKCInventoryQty = nKCInventoryQty
                    End If

                    ' This record's movement is added to the opening balance. With 90 to start and
                    ' 10 in on this day, the balance becomes 100.
                    nKCInventoryQty = nKCInventoryQty + Me.G_objService.SB_MyVal(rsData.Fields("InInventoryQty").Value) - Me.G_objService.SB_MyVal(rsData.Fields("OutInventoryQty").Value)
                    ' The in and out cells take the record's own totals as text. The balance cell
                    ' takes the running total.
                    drAdd(Me.G_objService.SB_MyTrim(rsData.Fields("GYear").Value) & "-" & Me.G_objService.SB_MyTrim(rsData.Fields("GMonth").Value) & "-" & Me.G_objService.SB_MyTrim(rsData.Fields("GDay").Value) & "进") = Me.G_objService.SB_MyTrim(rsData.Fields("InInventoryQty").Value)
                    drAdd(Me.G_objService.SB_MyTrim(rsData.Fields("GYear").Value) & "-" & Me.G_objService.SB_MyTrim(rsData.Fields("GMonth").Value) & "-" & Me.G_objService.SB_MyTrim(rsData.Fields("GDay").Value) & "出") = Me.G_objService.SB_MyTrim(rsData.Fields("OutInventoryQty").Value)
                    drAdd(Me.G_objService.SB_MyTrim(rsData.Fields("GYear").Value) & "-" & Me.G_objService.SB_MyTrim(rsData.Fields("GMonth").Value) & "-" & Me.G_objService.SB_MyTrim(rsData.Fields("GDay").Value) & "库存") = nKCInventoryQty

                    ' Every day from the range start up to this record's day that is still blank
                    ' gets 0 in, 0 out and the balance before this record's movement. For example,
                    ' 100 − 10 + 0 = 90. The record's own day is already filled and is skipped.
                    For I = 0 To DateDiff("d", Me.G_objService.DB_MyDate(strDateFrom), Me.G_objService.DB_MyDate(Me.G_objService.SB_MyTrim(rsData.Fields("GYear").Value) & "-" & Me.G_objService.SB_MyTrim(rsData.Fields("GMonth").Value) & "-" & Me.G_objService.SB_MyTrim(rsData.Fields("GDay").Value)))
                        dDateFrom = DateAdd(DateInterval.Day, I, Me.G_objService.DB_MyDate(strDateFrom))
                        If Me.G_objService.SB_MyTrim(drAdd(Year(dDateFrom) & "-" & Month(dDateFrom) & "-" & Day(dDateFrom) & "进")) = "" Then
                            drAdd(Year(dDateFrom) & "-" & Month(dDateFrom) & "-" & Day(dDateFrom) & "进") = 0
                            drAdd(Year(dDateFrom) & "-" & Month(dDateFrom) & "-" & Day(dDateFrom) & "出") = 0
                            drAdd(Year(dDateFrom) & "-" & Month(dDateFrom) & "-" & Day(dDateFrom) & "库存") = nKCInventoryQty - Me.G_objService.SB_MyTrim(rsData.Fields("InInventoryQty").Value) + Me.G_objService.SB_MyTrim(rsData.Fields("OutInventoryQty").Value)
                        Else

                        End If
                    Next
                    ' This remembers the current key, the record's in and out totals, and its
                    ' date. The same-day check and the next back-fill depend on these values.
                    strWareHouseNamec = Me.G_objService.SB_MyTrim(rsData.Fields("WareHouseNamec").Value)
                    strCustomernameC = Me.G_objService.SB_MyTrim(rsData.Fields("CustomernameC").Value)
                    strMaterialNameC = Me.G_objService.SB_MyTrim(rsData.Fields("MaterialNameC").Value)
                    strInItemCargoNo = Me.G_objService.SB_MyTrim(rsData.Fields("InItemCargoNo").Value)
                    nInventoryQty = Me.G_objService.SB_MyVal(rsData.Fields("InInventoryQty").Value)
                    nOutInventoryQty = Me.G_objService.SB_MyVal(rsData.Fields("OutInventoryQty").Value)
                    strDateFromin = CDate(Me.G_objService.SB_MyTrim(rsData.Fields("GYear").Value) & "-" & Me.G_objService.SB_MyTrim(rsData.Fields("GMonth").Value) & "-" & Me.G_objService.SB_MyTrim(rsData.Fields("GDay").Value))
                Else
                    ' A change in warehouse name, customer name or item closes the row being built
                    ' and starts a new one.
                    If strWareHouseNamec <> Me.G_objService.SB_MyTrim(rsData.Fields("WareHouseNamec").Value) Or strCustomernameC <> Me.G_objService.SB_MyTrim(rsData.Fields("CustomernameC").Value) Or strInItemCargoNo <> Me.G_objService.SB_MyTrim(rsData.Fields("InItemCargoNo").Value) Then
                        ' Days still blank through the range end get zeros and the last running
                        ' balance. For example, if the last movement was on day 3 with a balance
                        ' of 100, days 4 to the end show 100. The row is then added to the table.
                        For I = 0 To Me.G_objService.DB_MyDate(strDateTo).Subtract(Me.G_objService.DB_MyDate(strDateFrom)).Days
                            dDateFrom = DateAdd(DateInterval.Day, I, Me.G_objService.DB_MyDate(strDateFrom))
                            If Me.G_objService.SB_MyTrim(drAdd(Year(dDateFrom) & "-" & Month(dDateFrom) & "-" & Day(dDateFrom) & "进")) = "" Then
                                drAdd(Year(dDateFrom) & "-" & Month(dDateFrom) & "-" & Day(dDateFrom) & "进") = 0
                                drAdd(Year(dDateFrom) & "-" & Month(dDateFrom) & "-" & Day(dDateFrom) & "出") = 0
                                drAdd(Year(dDateFrom) & "-" & Month(dDateFrom) & "-" & Day(dDateFrom) & "库存") = nKCInventoryQty
                            Else

                            End If
                        Next
                        ' The new row is set up exactly as for the first record: codes, names,
                        ' material details, its own opening balance, this record's movement and a
                        ' back-fill from the range start.
                        nInventoryQty = 0
                        nOutInventoryQty = 0
                        dsData.Rows.Add(drAdd)
                        drAdd = dsData.NewRow
                        drAdd("客户编号") = Me.G_objService.SB_MyTrim(rsData.Fields("InCustomerNo").Value)
                        drAdd("仓库编号") = Me.G_objService.SB_MyTrim(rsData.Fields("WareHouseNo").Value)
                        drAdd("货物编号") = Me.G_objService.SB_MyTrim(rsData.Fields("InItemCargoNo").Value)

                        drAdd("操作仓库") = Me.G_objService.SB_MyTrim(rsData.Fields("WareHouseNamec").Value)
                        drAdd("客户") = Me.G_objService.SB_MyTrim(rsData.Fields("CustomernameC").Value)
                        objMTMaterial.LoadFromDB(Me.G_objService.SB_MyTrim(rsData.Fields("InItemCargoNo").Value))
                        objWMSMTPackage.LoadFromDB(objMTMaterial.WMSPackageID)
                        drAdd("货物名称") = objMTMaterial.MaterialNameC
                        drAdd("物料代码") = objMTMaterial.CargoCodeNo
                        drAdd("货物型号") = objMTMaterial.CargoStyleNo
                        drAdd("包装方式") = objWMSMTPackage.PackageStyle
                        strSQL4 = "Select Sum(InItemQty) As KCInventoryQty from WMSInMain,WMSInItem Where WMSInMain.InMainID=WMSInItem.InMainID and WMSInMain.confirmflag=1 and  WareHouseNo='" & SQLValue(rsData.Fields("WareHouseNo").Value) & "' and InCustomerNo='" & SQLValue(rsData.Fields("InCustomerNo").Value) & "' and InItemCargoNo='" & SQLValue(rsData.Fields("InItemCargoNo").Value) & "'"
                        strSQL4 = Me.G_objService.SB_AddSQLString(strSQL4, " and WMSInMain.InMainDate<'" & Me.G_objService.DB_MyDate(strDateFrom) & "'")
                        rsKC1 = Me.G_objService.DB_ExecSelectSQL(strSQL4, False)
                        If rsKC1.EOF = False Then
                            nKCInventoryQty = Me.G_objService.SB_MyVal(rsKC1.Fields("KCInventoryQty").Value)
                        Else
                            nKCInventoryQty = 0
                        End If
                        strSQL4 = "Select Sum(OutItemQty) As KCInventoryQty from WMSOutMain,WMSOutItem Where WMSOutMain.OutMainID=WMSOutItem.OutMainID and  WareHouseNo='" & SQLValue(rsData.Fields("WareHouseNo").Value) & "' and OutCustomerNo='" & SQLValue(rsData.Fields("InCustomerNo").Value) & "' and OutItemCargoNo='" & SQLValue(rsData.Fields("InItemCargoNo").Value) & "'"
                        strSQL4 = Me.G_objService.SB_AddSQLString(strSQL4, " and WMSOutMain.OutMainDate<'" & Me.G_objService.DB_MyDate(strDateFrom) & "'")
                        rsKC1 = Me.G_objService.DB_ExecSelectSQL(strSQL4, False)
                        If rsKC1.EOF = False Then
                            nKCInventoryQty = nKCInventoryQty - Me.G_objService.SB_MyVal(rsKC1.Fields("KCInventoryQty").Value)
                        Else
                            nKCInventoryQty = nKCInventoryQty
                        End If


                        nKCInventoryQty = nKCInventoryQty + Me.G_objService.SB_MyVal(rsData.Fields("InInventoryQty").Value) - Me.G_objService.SB_MyVal(rsData.Fields("OutInventoryQty").Value)
                        drAdd(Me.G_objService.SB_MyTrim(rsData.Fields("GYear").Value) & "-" & Me.G_objService.SB_MyTrim(rsData.Fields("GMonth").Value) & "-" & Me.G_objService.SB_MyTrim(rsData.Fields("GDay").Value) & "进") = Me.G_objService.SB_MyTrim(rsData.Fields("InInventoryQty").Value)
                        drAdd(Me.G_objService.SB_MyTrim(rsData.Fields("GYear").Value) & "-" & Me.G_objService.SB_MyTrim(rsData.Fields("GMonth").Value) & "-" & Me.G_objService.SB_MyTrim(rsData.Fields("GDay").Value) & "出") = Me.G_objService.SB_MyTrim(rsData.Fields("OutInventoryQty").Value)
                        drAdd(Me.G_objService.SB_MyTrim(rsData.Fields("GYear").Value) & "-" & Me.G_objService.SB_MyTrim(rsData.Fields("GMonth").Value) & "-" & Me.G_objService.SB_MyTrim(rsData.Fields("GDay").Value) & "库存") = nKCInventoryQty
                        For I = 0 To DateDiff("d", Me.G_objService.DB_MyDate(strDateFrom), Me.G_objService.DB_MyDate(Me.G_objService.SB_MyTrim(rsData.Fields("GYear").Value) & "-" & Me.G_objService.SB_MyTrim(rsData.Fields("GMonth").Value) & "-" & Me.G_objService.SB_MyTrim(rsData.Fields("GDay").Value)))
                            dDateFrom = DateAdd(DateInterval.Day, I, Me.G_objService.DB_MyDate(strDateFrom))
                            If Me.G_objService.SB_MyTrim(drAdd(Year(dDateFrom) & "-" & Month(dDateFrom) & "-" & Day(dDateFrom) & "进")) = "" Then
                                drAdd(Year(dDateFrom) & "-" & Month(dDateFrom) & "-" & Day(dDateFrom) & "进") = 0
                                drAdd(Year(dDateFrom) & "-" & Month(dDateFrom) & "-" & Day(dDateFrom) & "出") = 0
                                drAdd(Year(dDateFrom) & "-" & Month(dDateFrom) & "-" & Day(dDateFrom) & "库存") = nKCInventoryQty - Me.G_objService.SB_MyTrim(rsData.Fields("InInventoryQty").Value) + Me.G_objService.SB_MyTrim(rsData.Fields("OutInventoryQty").Value)
                            Else

                            End If
                        Next
                        strWareHouseNamec = Me.G_objService.SB_MyTrim(rsData.Fields("WareHouseNamec").Value)
                        strCustomernameC = Me.G_objService.SB_MyTrim(rsData.Fields("CustomernameC").Value)
                        strMaterialNameC = Me.G_objService.SB_MyTrim(rsData.Fields("MaterialNameC").Value)
                        strInItemCargoNo = Me.G_objService.SB_MyTrim(rsData.Fields("InItemCargoNo").Value)
                        nInventoryQty = Me.G_objService.SB_MyVal(rsData.Fields("InInventoryQty").Value)
                        nOutInventoryQty = Me.G_objService.SB_MyVal(rsData.Fields("OutInventoryQty").Value)
                        strDateFromin = CDate(Me.G_objService.SB_MyTrim(rsData.Fields("GYear").Value) & "-" & Me.G_objService.SB_MyTrim(rsData.Fields("GMonth").Value) & "-" & Me.G_objService.SB_MyTrim(rsData.Fields("GDay").Value))
                    Else
                        ' For a record of the same key, the running balance absorbs this record's
                        ' in minus out.
                        nKCInventoryQty = nKCInventoryQty + Me.G_objService.SB_MyVal(rsData.Fields("InInventoryQty").Value) - Me.G_objService.SB_MyVal(rsData.Fields("OutInventoryQty").Value)


                        ' A record on the same day as the previous one is the other half of an
                        ' inbound and outbound pair for that day.
                        If strDateFromin = Me.G_objService.SB_MyTrim(rsData.Fields("GYear").Value) & "-" & Me.G_objService.SB_MyTrim(rsData.Fields("GMonth").Value) & "-" & Me.G_objService.SB_MyTrim(rsData.Fields("GDay").Value) Then
                            ' When the previous record was outbound and this one is inbound, the
                            ' in cell takes this record's total and the out cell keeps the
                            ' previous total, so both appear. For example, a previous 5 out and a
                            ' balance of 95, followed now by 10 in, give 10, 5 and 105.
                            If nOutInventoryQty > 0 And Me.G_objService.SB_MyVal(rsData.Fields("InInventoryQty").Value) > 0 Then
                                drAdd(Me.G_objService.SB_MyTrim(rsData.Fields("GYear").Value) & "-" & Me.G_objService.SB_MyTrim(rsData.Fields("GMonth").Value) & "-" & Me.G_objService.SB_MyTrim(rsData.Fields("GDay").Value) & "进") = Me.G_objService.SB_MyTrim(rsData.Fields("InInventoryQty").Value)
                                drAdd(Me.G_objService.SB_MyTrim(rsData.Fields("GYear").Value) & "-" & Me.G_objService.SB_MyTrim(rsData.Fields("GMonth").Value) & "-" & Me.G_objService.SB_MyTrim(rsData.Fields("GDay").Value) & "出") = nOutInventoryQty
                                drAdd(Me.G_objService.SB_MyTrim(rsData.Fields("GYear").Value) & "-" & Me.G_objService.SB_MyTrim(rsData.Fields("GMonth").Value) & "-" & Me.G_objService.SB_MyTrim(rsData.Fields("GDay").Value) & "库存") = nKCInventoryQty
                                nInventoryQty = Me.G_objService.SB_MyVal(rsData.Fields("InInventoryQty").Value)
                                nOutInventoryQty = nOutInventoryQty
                            Else
                                ' In every other same-day case, this record's in and out are added
                                ' to the previous record's, so both appear in the cells.
                                drAdd(Me.G_objService.SB_MyTrim(rsData.Fields("GYear").Value) & "-" & Me.G_objService.SB_MyTrim(rsData.Fields("GMonth").Value) & "-" & Me.G_objService.SB_MyTrim(rsData.Fields("GDay").Value) & "进") = nInventoryQty + Me.G_objService.SB_MyVal(rsData.Fields("InInventoryQty").Value)
                                drAdd(Me.G_objService.SB_MyTrim(rsData.Fields("GYear").Value) & "-" & Me.G_objService.SB_MyTrim(rsData.Fields("GMonth").Value) & "-" & Me.G_objService.SB_MyTrim(rsData.Fields("GDay").Value) & "出") = nOutInventoryQty + Me.G_objService.SB_MyVal(rsData.Fields("OutInventoryQty").Value)
                                drAdd(Me.G_objService.SB_MyTrim(rsData.Fields("GYear").Value) & "-" & Me.G_objService.SB_MyTrim(rsData.Fields("GMonth").Value) & "-" & Me.G_objService.SB_MyTrim(rsData.Fields("GDay").Value) & "库存") = nKCInventoryQty
                                nInventoryQty = nInventoryQty + Me.G_objService.SB_MyVal(rsData.Fields("InInventoryQty").Value)
                                nOutInventoryQty = nOutInventoryQty + Me.G_objService.SB_MyVal(rsData.Fields("OutInventoryQty").Value)
                            End If
                        Else
                            ' A record on a new day writes its own in, out and balance, and stores
                            ' its totals for the back-fill.
                            drAdd(Me.G_objService.SB_MyTrim(rsData.Fields("GYear").Value) & "-" & Me.G_objService.SB_MyTrim(rsData.Fields("GMonth").Value) & "-" & Me.G_objService.SB_MyTrim(rsData.Fields("GDay").Value) & "进") = Me.G_objService.SB_MyTrim(rsData.Fields("InInventoryQty").Value)
                            drAdd(Me.G_objService.SB_MyTrim(rsData.Fields("GYear").Value) & "-" & Me.G_objService.SB_MyTrim(rsData.Fields("GMonth").Value) & "-" & Me.G_objService.SB_MyTrim(rsData.Fields("GDay").Value) & "出") = Me.G_objService.SB_MyTrim(rsData.Fields("OutInventoryQty").Value)
                            drAdd(Me.G_objService.SB_MyTrim(rsData.Fields("GYear").Value) & "-" & Me.G_objService.SB_MyTrim(rsData.Fields("GMonth").Value) & "-" & Me.G_objService.SB_MyTrim(rsData.Fields("GDay").Value) & "库存") = nKCInventoryQty
                            nInventoryQty = Me.G_objService.SB_MyVal(rsData.Fields("InInventoryQty").Value)
                            nOutInventoryQty = Me.G_objService.SB_MyVal(rsData.Fields("OutInventoryQty").Value)
                        End If
                        ' Blank days between the previous movement and this one get the balance
                        ' before this day's movements, found by undoing the stored in and out.
                        ' With 105 after 10 in and 5 out, the result is 105 − 10 + 5 = 100. Only
                        ' blank cells are written, so days already filled stay as they are.
                        For I = 0 To DateDiff("d", Me.G_objService.DB_MyDate(strDateFrom), Me.G_objService.DB_MyDate(Me.G_objService.SB_MyTrim(rsData.Fields("GYear").Value) & "-" & Me.G_objService.SB_MyTrim(rsData.Fields("GMonth").Value) & "-" & Me.G_objService.SB_MyTrim(rsData.Fields("GDay").Value)))
                            dDateFrom = DateAdd(DateInterval.Day, I, Me.G_objService.DB_MyDate(strDateFrom))
                            If Me.G_objService.SB_MyTrim(drAdd(Year(dDateFrom) & "-" & Month(dDateFrom) & "-" & Day(dDateFrom) & "进")) = "" Then
                                drAdd(Year(dDateFrom) & "-" & Month(dDateFrom) & "-" & Day(dDateFrom) & "进") = 0
                                drAdd(Year(dDateFrom) & "-" & Month(dDateFrom) & "-" & Day(dDateFrom) & "出") = 0
                                drAdd(Year(dDateFrom) & "-" & Month(dDateFrom) & "-" & Day(dDateFrom) & "库存") = nKCInventoryQty - nInventoryQty + nOutInventoryQty
                            Else

                            End If

                        Next

                        strWareHouseNamec = Me.G_objService.SB_MyTrim(rsData.Fields("WareHouseNamec").Value)
                        strCustomernameC = Me.G_objService.SB_MyTrim(rsData.Fields("CustomernameC").Value)
                        strMaterialNameC = Me.G_objService.SB_MyTrim(rsData.Fields("MaterialNameC").Value)
                        strInItemCargoNo = Me.G_objService.SB_MyTrim(rsData.Fields("InItemCargoNo").Value)
                        ' The record's date is remembered so the next record can tell whether it
                        ' falls on the same day.
                        strDateFromin = CDate(Me.G_objService.SB_MyTrim(rsData.Fields("GYear").Value) & "-" & Me.G_objService.SB_MyTrim(rsData.Fields("GMonth").Value) & "-" & Me.G_objService.SB_MyTrim(rsData.Fields("GDay").Value))
                    End If
                End If

                rsData.MoveNext()
            Loop
            ' After the last record, the row being built has its remaining blank days filled with
            ' the final balance and is added to the table.
            If drAdd.RowState = DataRowState.Detached Then
                For I = 0 To Me.G_objService.DB_MyDate(strDateTo).Subtract(Me.G_objService.DB_MyDate(strDateFrom)).Days
                    dDateFrom = DateAdd(DateInterval.Day, I, Me.G_objService.DB_MyDate(strDateFrom))
                    If Me.G_objService.SB_MyTrim(drAdd(Year(dDateFrom) & "-" & Month(dDateFrom) & "-" & Day(dDateFrom) & "进")) = "" Then
                        drAdd(Year(dDateFrom) & "-" & Month(dDateFrom) & "-" & Day(dDateFrom) & "进") = 0
                        drAdd(Year(dDateFrom) & "-" & Month(dDateFrom) & "-" & Day(dDateFrom) & "出") = 0
                        drAdd(Year(dDateFrom) & "-" & Month(dDateFrom) & "-" & Day(dDateFrom) & "库存") = nKCInventoryQty
                    End If
                Next
                dsData.Rows.Add(drAdd)
            End If
        Else

        End If
        rsData.Close()
        ' The second pass covers keys that held stock before the range start but have no inbound
        ' or outbound record inside the range.
        strWeekFront = "" : strWeekAfter = "" : nKCInventoryQty = 0
        strWeekFront = "Select WMSInMain.WareHouseNo,WMSInMStkN.objectnamec as WareHouseNamec,WMSInMain.InCustomerNo,InCustomerNo.ObjectnameC as CustomernameC,InItemCargoNo,WMSItCNo.MaterialNameC,Sum(InItemQty) As KCInventoryQty from WMSInMain,WMSInItem,MTObject As WMSInMStkN,MTObject As InCustomerNo, MTMaterial As WMSItCNo  Where WMSInMain.InMainID=WMSInItem.InMainID and WMSInMain.confirmflag=1 And WMSInMain.WareHouseNo *= WMSInMStkN.ObjectNo And WMSInMain.InCustomerNo *= InCustomerNo.ObjectNo And WMSInItem.InItemCargoNo = WMSItCNo.MaterialNo "
        ' The trailing comma is removed before the list goes into NOT IN. Exclusion is by the
        ' warehouse, customer and item together, so only keys that moved in the range are left
        ' out of this pass.
        If Len(strSQL3) > 0 Then
            strSQL3 = Left(strSQL3, Len(strSQL3) - 1)
            strWeekFront = strWeekFront & " and LTRIM(RTRIM(WMSInMain.WareHouseNo))+'|'+LTRIM(RTRIM(WMSInMain.InCustomerNo))+'|'+LTRIM(RTRIM(InItemCargoNo)) not in (" & Me.G_objService.SB_MyTrim(strSQL3) & ")"
        End If

        If Me.mtCustomerNo.Value <> "" Then
            strWeekFront = strWeekFront & " and WMSInMain.InCustomerNo='" & Replace(Me.mtCustomerNo.Value, "'", "''") & "'"
        End If
        If Me.mtWareHouseNo.Value <> "" Then
            strWeekFront = strWeekFront & " and WMSInMain.WareHouseNo='" & Replace(Me.mtWareHouseNo.Value, "'", "''") & "'"
        End If
        If Me.mtItemCargoNo.Value <> "" Then
            strWeekFront = strWeekFront & " and WMSInItem.InItemCargoNo='" & Replace(Me.mtItemCargoNo.Value, "'", "''") & "'"
        End If
        If Me.txtMaterialNameC.Value <> "" Then
            strWeekFront = strWeekFront & " and WMSItCNo.MaterialNameC like '%" & Replace(Me.txtMaterialNameC.Value, "'", "''") & "%'"
        End If
        If Me.txtItemStyleNo.Value <> "" Then
            strWeekFront = strWeekFront & " and WMSInItem.InItemStyleNo='" & Replace(Me.txtItemStyleNo.Value, "'", "''") & "'"
        End If
        ' Only inbound dated strictly before the range start is counted. Page_Load guarantees the
        ' start date is entered in this mode.
        strWeekFront = strWeekFront & " and WMSInMain.InMainDate<'" & Me.G_objService.DB_MyDate(strDateFrom) & "'"
        strWeekFront = strWeekFront & "  Group By WMSInMain.WareHouseNo,WMSInMStkN.objectnamec,WMSInMain.InCustomerNo,InCustomerNo.ObjectnameC,InItemCargoNo,WMSItCNo.MaterialNameC order by WareHouseNamec,CustomernameC,InItemCargoNo"
        rsKC = Me.G_objService.DB_ExecSelectSQL(strWeekFront, False)
        While rsKC.EOF = False
            ' The opening balance is this key's inbound before the start, minus its outbound
            ' before the start.
            nKCInventoryQty = Me.G_objService.SB_MyVal(rsKC.Fields("KCInventoryQty").Value)
            strWeekAfter = "Select Sum(OutItemQty) As KCInventoryQty from WMSOutMain,WMSOutItem Where WMSOutMain.OutMainID=WMSOutItem.OutMainID and  WareHouseNo='" & SQLValue(rsKC.Fields("WareHouseNo").Value) & "' and OutCustomerNo='" & SQLValue(rsKC.Fields("InCustomerNo").Value) & "' and OutItemCargoNo='" & SQLValue(rsKC.Fields("InItemCargoNo").Value) & "'"
            strWeekAfter = strWeekAfter & " and WMSOutMain.OutMainDate<'" & Me.G_objService.DB_MyDate(strDateFrom) & "'"
            rsKC1 = Me.G_objService.DB_ExecSelectSQL(strWeekAfter, False)
            If rsKC1.EOF = False Then
                nKCInventoryQty = nKCInventoryQty - Me.G_objService.SB_MyVal(rsKC1.Fields("KCInventoryQty").Value)
            Else
                nKCInventoryQty = nKCInventoryQty
            End If
            ' Only keys with a positive opening balance get a row. Each day shows 0 in, 0 out and
            ' that same balance, because nothing moved in the range.
            If nKCInventoryQty > 0 Then
                drAdd = dsData.NewRow
                drAdd("客户编号") = Me.G_objService.SB_MyTrim(rsKC.Fields("InCustomerNo").Value)
                drAdd("仓库编号") = Me.G_objService.SB_MyTrim(rsKC.Fields("WareHouseNo").Value)
                drAdd("货物编号") = Me.G_objService.SB_MyTrim(rsKC.Fields("InItemCargoNo").Value)
                drAdd("操作仓库") = Me.G_objService.SB_MyTrim(rsKC.Fields("WareHouseNamec").Value)
                drAdd("客户") = Me.G_objService.SB_MyTrim(rsKC.Fields("CustomernameC").Value)
                objMTMaterial.LoadFromDB(Me.G_objService.SB_MyTrim(rsKC.Fields("InItemCargoNo").Value))
                objWMSMTPackage.LoadFromDB(objMTMaterial.WMSPackageID)
                drAdd("货物名称") = objMTMaterial.MaterialNameC
                drAdd("物料代码") = objMTMaterial.CargoCodeNo
                drAdd("货物型号") = objMTMaterial.CargoStyleNo
                drAdd("包装方式") = objWMSMTPackage.PackageStyle
                For I = 0 To Me.G_objService.DB_MyDate(strDateTo).Subtract(Me.G_objService.DB_MyDate(strDateFrom)).Days
                    dDateFrom = DateAdd(DateInterval.Day, I, Me.G_objService.DB_MyDate(strDateFrom))
                    drAdd(Year(dDateFrom) & "-" & Month(dDateFrom) & "-" & Day(dDateFrom) & "进") = 0
                    drAdd(Year(dDateFrom) & "-" & Month(dDateFrom) & "-" & Day(dDateFrom) & "出") = 0
                    drAdd(Year(dDateFrom) & "-" & Month(dDateFrom) & "-" & Day(dDateFrom) & "库存") = nKCInventoryQty
                Next
                dsData.Rows.Add(drAdd)
            End If
            rsKC.MoveNext()

        End While
        MakeToXML(xmlDST, dsData, False)
        Return xmlDST
    End Function

    ''' <summary>
    ''' Trims the value with SB_MyTrim and doubles every single quote so it can sit inside a quoted
    ''' SQL literal. For example, a'b becomes a''b.
    ''' </summary>
    Private Function SQLValue(ByVal vValue As Object) As String
        Return Replace(Me.G_objService.SB_MyTrim(vValue), "'", "''")
    End Function

    ''' <summary>
    ''' Writes the table as a Recordset root element with one RowN element per row and one CJ
    ''' element per column. RowsCount holds the number of Row elements. It returns True only when at
    ''' least one row was written.
    ''' </summary>
    Public Function MakeToXML(ByRef oXML As XmlDocument, ByRef oData As DataTable, Optional ByVal bWithHead As Boolean = False, Optional ByVal lColFrom As Integer = -1, Optional ByVal lColTo As Integer = -1) As Boolean
        Dim I As Integer
        Dim J As Integer
        Dim lHead As Integer
        Dim objAttr As XmlAttribute
        Dim objNode As XmlNode
        Dim objRoot As XmlElement
        Dim objRow As XmlNode

        MakeToXML = False
        ' An empty table leaves oXML untouched and returns False.
        If oData.Rows.Count > 0 Then
            lHead = 0
            ' Negative bounds mean the first and last column. An upper bound past the end is also
            ' clamped. For example, with 12 columns, lColTo of -1 or 20 both become 11.
            If lColFrom < 0 Then lColFrom = 0
            If lColTo < 0 Or lColTo >= oData.Columns.Count Then lColTo = oData.Columns.Count - 1
            objRoot = oXML.CreateElement("Recordset")
            ' A header row of column captions becomes Row0 and shifts the data rows to start at
            ' Row1.
            If bWithHead Then
                lHead = 1
                objRow = oXML.CreateNode(XmlNodeType.Element, "Row" & Trim(CStr(0)), "")
                For J = lColFrom To lColTo
                    ' Element names use the absolute column index, so a range starting at column 2
                    ' begins with C2 and not C0.
                    objNode = oXML.CreateNode(XmlNodeType.Element, "C" & Trim(CStr(J)), "")
                    objNode.InnerText = oData.Columns(J).Caption
                    objRow.AppendChild(objNode)
                Next
                objRoot.AppendChild(objRow)
            End If
            For I = 0 To oData.Rows.Count - 1
                objRow = oXML.CreateNode(XmlNodeType.Element, "Row" & Trim(CStr(I + lHead)), "")
                For J = lColFrom To lColTo
                    objNode = oXML.CreateNode(XmlNodeType.Element, "C" & Trim(CStr(J)), "")
                    objNode.InnerText = Me.G_objService.SB_MyTrim(oData.Rows(I)(J))
                    objRow.AppendChild(objNode)
                Next
                objRoot.AppendChild(objRow)
            Next
            ' RowsCount includes the header row. Three data rows with a header give Row0 to Row3
            ' and a RowsCount of 4.
            objAttr = oXML.CreateAttribute("RowsCount")
            objAttr.Value = Trim(CStr(oData.Rows.Count + lHead))
            objRoot.Attributes.SetNamedItem(objAttr)
            ' The root is appended last. oXML must not already have a document element, because an
            ' XmlDocument accepts only one.
            oXML.AppendChild(objRoot)
            MakeToXML = True
        End If
    End Function
End Class
