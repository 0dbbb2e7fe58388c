Option Explicit On

Imports AWSysClass.CommFunc
Imports CalvoBex.SysDataAttr
Imports AWSysSvrPrtMain.SvrPrtMainService
Imports ADODB
Imports System.Web
Imports System.Data.SqlClient
Imports System.Xml
Imports System.Math

''' <summary>
''' Report page that reads the report kind from the WeekIndex query value. On postback, Page_Load
''' runs the matching builder and gives its XML to the list view. Each builder fills a DataTable
''' from ADODB recordsets and turns it into XML with MakeToXML.
''' </summary>
Public Class AnalysisWeek : Inherits WelraVio.SysPageBase

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: 这个调用是 ASP.NET Web 窗体设计器所必需的。
        '不要使用代码编辑器修改它。
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Runs on every request. It sets the column captions and the visibility of the condition
    ''' controls from WeekIndex before any data loads, so the layout is in place by the time the
    ''' builder runs later in the same call. Each caption string lists the same columns, in the same
    ''' order, as the DataTable that the builder for that index produces.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Both values come from the query string, so the report kind stays the same across
        ' postbacks of one URL. A WeekIndex that matches no Case below leaves the caption empty
        ' and loads no data.
        Dim lQryIdx As Integer = G_objService.SB_MyVal(Me.Request.QueryString("QueryIndex"))
        Dim lWeekIndex As Integer = G_objService.SB_MyVal(Me.Request.QueryString("WeekIndex"))

        ' Only a positive index overrides the setting the query control already has.
        If lQryIdx > 0 Then CtlQuery1.QryIdx = lQryIdx

        ' Cleared first, so an unmatched WeekIndex leaves no stale caption.
        Me.Ctllistview1.CaptionString = ""
        ' Cases 1 to 4 describe 57 columns (a name, the year, then Week1 to Week55), matching
        ' GetWeekXML. Cases 1 and 3 label the first column as supplier, 2 and 4 as customer. Cases
        ' 100 and 101 describe 14 columns (label, year, twelve months). Cases 200 and 201 describe
        ' 15, with the total column that GetCusAccXML and GetCusAccOverXML fill.
        Select Case lWeekIndex
            Case 1
                Me.Ctllistview1.CaptionString = "供应商[1100/0],Year[800/1],Week1[800/1],Week2[800/1],Week3[800/1],Week4[800/1],Week5[800/1],Week6[800/1],Week7[800/1],Week8[800/1],Week9[800/1],Week10[800/1],Week11[800/1],Week12[800/1],Week13[800/1],Week14[800/1],Week15[800/1],Week16[800/1],Week17[800/1],Week18[800/1],Week19[800/1],Week20[800/1],Week21[800/1],Week22[800/1],Week23[800/1],Week24[800/1],Week25[800/1],Week26[800/1],Week27[800/1],Week28[800/1],Week29[800/1],Week30[800/1],Week31[800/1],Week32[800/1],Week33[800/1],Week34[800/1],Week35[800/1],Week36[800/1],Week37[800/1],Week38[800/1],Week39[800/1],Week40[800/1],Week41[800/1],Week42[800/1],Week43[800/1],Week44[800/1],Week45[800/1],Week46[800/1],Week47[800/1],Week48[800/1],Week49[800/1],Week50[800/1],Week51[800/1],Week52[800/1],Week53[800/1],Week54[800/1],Week55[800/1]"
            Case 2
                Me.Ctllistview1.CaptionString = "客户[1100/0],Year[800/1],Week1[800/1],Week2[800/1],Week3[800/1],Week4[800/1],Week5[800/1],Week6[800/1],Week7[800/1],Week8[800/1],Week9[800/1],Week10[800/1],Week11[800/1],Week12[800/1],Week13[800/1],Week14[800/1],Week15[800/1],Week16[800/1],Week17[800/1],Week18[800/1],Week19[800/1],Week20[800/1],Week21[800/1],Week22[800/1],Week23[800/1],Week24[800/1],Week25[800/1],Week26[800/1],Week27[800/1],Week28[800/1],Week29[800/1],Week30[800/1],Week31[800/1],Week32[800/1],Week33[800/1],Week34[800/1],Week35[800/1],Week36[800/1],Week37[800/1],Week38[800/1],Week39[800/1],Week40[800/1],Week41[800/1],Week42[800/1],Week43[800/1],Week44[800/1],Week45[800/1],Week46[800/1],Week47[800/1],Week48[800/1],Week49[800/1],Week50[800/1],Week51[800/1],Week52[800/1],Week53[800/1],Week54[800/1],Week55[800/1]"
            Case 3
                Me.Ctllistview1.CaptionString = "供应商[1100/0],Year[800/1],Week1[800/1],Week2[800/1],Week3[800/1],Week4[800/1],Week5[800/1],Week6[800/1],Week7[800/1],Week8[800/1],Week9[800/1],Week10[800/1],Week11[800/1],Week12[800/1],Week13[800/1],Week14[800/1],Week15[800/1],Week16[800/1],Week17[800/1],Week18[800/1],Week19[800/1],Week20[800/1],Week21[800/1],Week22[800/1],Week23[800/1],Week24[800/1],Week25[800/1],Week26[800/1],Week27[800/1],Week28[800/1],Week29[800/1],Week30[800/1],Week31[800/1],Week32[800/1],Week33[800/1],Week34[800/1],Week35[800/1],Week36[800/1],Week37[800/1],Week38[800/1],Week39[800/1],Week40[800/1],Week41[800/1],Week42[800/1],Week43[800/1],Week44[800/1],Week45[800/1],Week46[800/1],Week47[800/1],Week48[800/1],Week49[800/1],Week50[800/1],Week51[800/1],Week52[800/1],Week53[800/1],Week54[800/1],Week55[800/1]"
            Case 4
                Me.Ctllistview1.CaptionString = "客户[1100/0],Year[800/1],Week1[800/1],Week2[800/1],Week3[800/1],Week4[800/1],Week5[800/1],Week6[800/1],Week7[800/1],Week8[800/1],Week9[800/1],Week10[800/1],Week11[800/1],Week12[800/1],Week13[800/1],Week14[800/1],Week15[800/1],Week16[800/1],Week17[800/1],Week18[800/1],Week19[800/1],Week20[800/1],Week21[800/1],Week22[800/1],Week23[800/1],Week24[800/1],Week25[800/1],Week26[800/1],Week27[800/1],Week28[800/1],Week29[800/1],Week30[800/1],Week31[800/1],Week32[800/1],Week33[800/1],Week34[800/1],Week35[800/1],Week36[800/1],Week37[800/1],Week38[800/1],Week39[800/1],Week40[800/1],Week41[800/1],Week42[800/1],Week43[800/1],Week44[800/1],Week45[800/1],Week46[800/1],Week47[800/1],Week48[800/1],Week49[800/1],Week50[800/1],Week51[800/1],Week52[800/1],Week53[800/1],Week54[800/1],Week55[800/1]"
            Case 100
                Me.Ctllistview1.CaptionString = "事故[1100/0],Year[800/1],1月[800/1],2月[800/1],3月[800/1],4月[800/1],5月[800/1],6月[800/1],7月[800/1],8月[800/1],9月[800/1],10月[800/1],11月[800/1],12月[800/1]"
            Case 101
                Me.Ctllistview1.CaptionString = "事故[1100/0],Year[800/1],1月[800/1],2月[800/1],3月[800/1],4月[800/1],5月[800/1],6月[800/1],7月[800/1],8月[800/1],9月[800/1],10月[800/1],11月[800/1],12月[800/1]"
            Case 200
                Me.Ctllistview1.CaptionString = "客户名称[2500/0],年份[900/2],一月[900/1],二月[900/1],三月[900/1],四月[900/1],五月[900/1],六月[900/1],七月[900/1],八月[900/1],九月[900/1],十月[900/1],十一月[900/1],十二月[900/1],总计[1200/1]"
            Case 201
                Me.Ctllistview1.CaptionString = "客户名称[2500/0],年份[900/2],一月[900/1],二月[900/1],三月[900/1],四月[900/1],五月[900/1],六月[900/1],七月[900/1],八月[900/1],九月[900/1],十月[900/1],十一月[900/1],十二月[900/1],总计[1200/1]"
        End Select
        Me.Ctllistview1.IsSort = True

        ' The type and department pickers are shown only for the two accident reports, because
        ' only cases 100 and 101 pass on the extra condition built from their values.
        If lWeekIndex = 100 Or lWeekIndex = 101 Then    ''增加 类别和事故 条件
            Me.ctProblemType.Visible = True
            Me.ctProblemDeptNo.Visible = True
        Else
            Me.ctProblemType.Visible = False
            Me.ctProblemDeptNo.Visible = False
        End If


        ' A first request shows an empty list. The queries run only after the form posts back with
        ' the conditions from CtlQuery1.
        If Me.IsPostBack = False Then       '第一次进入时无数据
            Me.Ctllistview1.Running = False
        Else                                      '第二次'第一次带查询条件进入，转入时
            ' Built on every postback but passed on only in cases 100 and 101. Each picker adds an
            ' equality test only when its value is above zero, so zero means no filter. Example:
            ' type 3 with department 0 gives a test that the bill's SvcOrderCustom row has
            ' ProblemType 3, and no department test.
            Dim strAttSQL2 As String

            If Me.ctProblemType.Value > 0 Then
                strAttSQL2 = strAttSQL2 + " And SvcOrderBill.OrderCustomID In (Select SvcOrderCustom.OrderCustomID From SvcOrderCustom Where SvcOrderCustom.ProblemType=" + CStr(Me.ctProblemType.Value) + ")"
            End If
            If Me.ctProblemDeptNo.Value > 0 Then
                strAttSQL2 = strAttSQL2 + " And SvcOrderBill.OrderCustomID In (Select SvcOrderCustom.OrderCustomID From SvcOrderCustom Where SvcOrderCustom.ProblemDeptNo=" + CStr(Me.ctProblemDeptNo.Value) + ")"
            End If

            ' Each builder returns an XmlDocument whose InnerXml is the Recordset element from
            ' MakeToXML. It is an empty string when the builder's table ended up with no rows.
            Select Case lWeekIndex
                Case 1
                    Me.Ctllistview1.SetData(GetWeekXML(1, CtlQuery1.GetQrySQL).InnerXml, False)
                Case 2
                    Me.Ctllistview1.SetData(GetWeekXML(2, CtlQuery1.GetQrySQL).InnerXml, False)
                Case 3
                    Me.Ctllistview1.SetData(GetWeekXML(3, CtlQuery1.GetQrySQL).InnerXml, False)
                Case 4
                    Me.Ctllistview1.SetData(GetWeekXML(4, CtlQuery1.GetQrySQL).InnerXml, False)
                Case 100
                    '按次数
                    Me.Ctllistview1.SetData(GetProblemDeptNo(CtlQuery1.GetQrySQL, strAttSQL2).InnerXml, False)
                Case 101
                    '按事故原因
                    Me.Ctllistview1.SetData(GetProblemReason(CtlQuery1.GetQrySQL, strAttSQL2).InnerXml, False)
                Case 200
                    '客户月帐单量
                    Me.Ctllistview1.SetData(GetCusAccXML(CtlQuery1.GetQrySQL).InnerXml, False)
                Case 201
                    '客户超期应收账
                    Me.Ctllistview1.SetData(GetCusAccOverXML(CtlQuery1.GetQrySQL).InnerXml, False)
            End Select

        End If

        Me.Ctllistview1.DoNewUpdate = &H2A0

        ' Buttons are added on every request, including the empty first view. The draw button's
        ' caption joins two captions looked up by field number with a comma, and its script text
        ' is "OnDraw()".
        Me.Ctllistview1.AddBtn("BtnDraw", G_objService.DB_GetFieldCaption(7002158) & "," & G_objService.DB_GetFieldCaption(7002159), "OnDraw()", True, 70, False)
        ' The month-notes button is left off the two receivable reports, 200 and 201.
        If lWeekIndex <> 200 And lWeekIndex <> 201 Then
            Me.Ctllistview1.AddBtn("BtnNote", "月份说明", "OnNote()", True, 70, False)
        End If
    End Sub

    ''' <summary>
    ''' Builds the weekly table for report kinds 1 to 4: one row per name and year with 55 week
    ''' cells, then one "Total" row per year taken over all names. Kinds 1 and 2 store a per-week
    ''' share and kinds 3 and 4 a per-week average. Kinds 1 and 3 group by the truck company's name,
    ''' while kinds 2 and 4 group by the customer's name.
    ''' </summary>
    Private Function GetWeekXML(ByVal lType As Integer, ByVal strAttSQL As String) As System.Xml.XmlDocument
        Dim objXML As New XmlDocument()
        Dim objData As New DataTable()


        Dim datRow As DataRow
        Dim lNum, lWeek, lToWeek As Integer
        Dim lCurYear As Integer
        Dim strCurObj As String

        ' Column order is fixed. Index 0 is the name, 1 is the year, and 2 to 56 hold Week1 to
        ' Week55, so a SQL week number w lands at index w + 1.
        objData.Columns.Add("MyObjName", Type.GetType("System.String"))
        objData.Columns.Add("Year", Type.GetType("System.Int32"))
        objData.Columns.Add("Week1", Type.GetType("System.Decimal"))
        objData.Columns.Add("Week2", Type.GetType("System.Decimal"))
        objData.Columns.Add("Week3", Type.GetType("System.Decimal"))
        objData.Columns.Add("Week4", Type.GetType("System.Decimal"))
        objData.Columns.Add("Week5", Type.GetType("System.Decimal"))
        objData.Columns.Add("Week6", Type.GetType("System.Decimal"))
        objData.Columns.Add("Week7", Type.GetType("System.Decimal"))
        objData.Columns.Add("Week8", Type.GetType("System.Decimal"))
        objData.Columns.Add("Week9", Type.GetType("System.Decimal"))
        objData.Columns.Add("Week10", Type.GetType("System.Decimal"))
        objData.Columns.Add("Week11", Type.GetType("System.Decimal"))
        objData.Columns.Add("Week12", Type.GetType("System.Decimal"))
        objData.Columns.Add("Week13", Type.GetType("System.Decimal"))
        objData.Columns.Add("Week14", Type.GetType("System.Decimal"))
        objData.Columns.Add("Week15", Type.GetType("System.Decimal"))
        objData.Columns.Add("Week16", Type.GetType("System.Decimal"))
        objData.Columns.Add("Week17", Type.GetType("System.Decimal"))
        objData.Columns.Add("Week18", Type.GetType("System.Decimal"))
        objData.Columns.Add("Week19", Type.GetType("System.Decimal"))
        objData.Columns.Add("Week20", Type.GetType("System.Decimal"))
        objData.Columns.Add("Week21", Type.GetType("System.Decimal"))
        objData.Columns.Add("Week22", Type.GetType("System.Decimal"))
        objData.Columns.Add("Week23", Type.GetType("System.Decimal"))
        objData.Columns.Add("Week24", Type.GetType("System.Decimal"))
        objData.Columns.Add("Week25", Type.GetType("System.Decimal"))
        objData.Columns.Add("Week26", Type.GetType("System.Decimal"))
        objData.Columns.Add("Week27", Type.GetType("System.Decimal"))
        objData.Columns.Add("Week28", Type.GetType("System.Decimal"))
        objData.Columns.Add("Week29", Type.GetType("System.Decimal"))
        objData.Columns.Add("Week30", Type.GetType("System.Decimal"))
        objData.Columns.Add("Week31", Type.GetType("System.Decimal"))
        objData.Columns.Add("Week32", Type.GetType("System.Decimal"))
        objData.Columns.Add("Week33", Type.GetType("System.Decimal"))
        objData.Columns.Add("Week34", Type.GetType("System.Decimal"))
        objData.Columns.Add("Week35", Type.GetType("System.Decimal"))
        objData.Columns.Add("Week36", Type.GetType("System.Decimal"))
        objData.Columns.Add("Week37", Type.GetType("System.Decimal"))
        objData.Columns.Add("Week38", Type.GetType("System.Decimal"))
        objData.Columns.Add("Week39", Type.GetType("System.Decimal"))
        objData.Columns.Add("Week40", Type.GetType("System.Decimal"))
        objData.Columns.Add("Week41", Type.GetType("System.Decimal"))
        objData.Columns.Add("Week42", Type.GetType("System.Decimal"))
        objData.Columns.Add("Week43", Type.GetType("System.Decimal"))
        objData.Columns.Add("Week44", Type.GetType("System.Decimal"))
        objData.Columns.Add("Week45", Type.GetType("System.Decimal"))
        objData.Columns.Add("Week46", Type.GetType("System.Decimal"))
        objData.Columns.Add("Week47", Type.GetType("System.Decimal"))
        objData.Columns.Add("Week48", Type.GetType("System.Decimal"))
        objData.Columns.Add("Week49", Type.GetType("System.Decimal"))
        objData.Columns.Add("Week50", Type.GetType("System.Decimal"))
        objData.Columns.Add("Week51", Type.GetType("System.Decimal"))
        objData.Columns.Add("Week52", Type.GetType("System.Decimal"))
        objData.Columns.Add("Week53", Type.GetType("System.Decimal"))
        objData.Columns.Add("Week54", Type.GetType("System.Decimal"))
        objData.Columns.Add("Week55", Type.GetType("System.Decimal"))

        lNum = 0
        lCurYear = -1
        Dim rsSource As ADODB.Recordset
        Dim strDo As String = ""


        ' SET DATEFIRST 1 makes Monday the first day of the week for this batch, so datepart(week,
        ' ...) counts weeks that start on Monday. It has to come before the SELECT in the same
        ' batch.
        strDo = strDo & " set datefirst 1" & Environment.NewLine
        If lType = 1 Then
            strDo = strDo & " select SendCompany.ObjectNameC as MyObjName,Year(SvcOrderBill.ShippingDate) as GYear,"
            strDo = strDo & " datepart(week,SvcOrderBill.ShippingDate) AS GWeek,"
            ' Share of truck bills in the group whose TrkSatiLevel is not 5, cast to two decimals.
            ' Example: 10 bills, 2 of them at level 5, give 8 * 1.0 / 10 = 0.80. The * 1.0 forces
            ' decimal division; integer division would give 0.
            strDo = strDo & " cast(sum(case SvcTruckBill.TrkSatiLevel when 5 then 0 else 1 end)*1.0/count(SvcTruckBill.TruckBillID) as numeric(10,2)) AS Rate"
            strDo = strDo & " from SvcOrderBill,SvcTruckBill,SvcOrderCustomer,MTObject as SendCompany"
            strDo = strDo & " where SvcOrderBill.OrderBillID = SvcTruckBill.OrderBillID"
            strDo = strDo & " and SvcOrderBill.TruckBillID = SvcTruckBill.TruckBillID"
            strDo = strDo & " and SvcOrderBill.OrderCustomerID = SvcOrderCustomer.OrderCustomerID"
            ' *= is SQL Server's old-style left outer join. Bills whose TruckCompanyNo has no
            ' MTObject match are still counted, grouped under a null name.
            strDo = strDo & " and SvcTruckBill.TruckCompanyNo *= SendCompany.ObjectNo"
            strDo = strDo & " group by SendCompany.ObjectNameC,Year(SvcOrderBill.ShippingDate),datepart(week,SvcOrderBill.ShippingDate)"
            strDo = strDo & " order by SendCompany.ObjectNameC,GYear,datepart(week,SvcOrderBill.ShippingDate)"
        End If
        If lType = 2 Then
            strDo = strDo & " select CustomerObject.ObjectNameC as MyObjName,Year(SvcOrderBill.ShippingDate) as GYear,"
            strDo = strDo & " datepart(week,SvcOrderBill.ShippingDate) AS GWeek,"
            strDo = strDo & " cast(sum(case SvcTruckBill.TrkSatiLevel when 5 then 0 else 1 end)*1.0/count(SvcTruckBill.TruckBillID) as numeric(10,2)) AS Rate"
            strDo = strDo & " from SvcOrderBill,SvcTruckBill,SvcOrderCustomer,MTObject As CustomerObject"
            strDo = strDo & " where SvcOrderBill.OrderBillID = SvcTruckBill.OrderBillID"
            strDo = strDo & " and SvcOrderBill.TruckBillID = SvcTruckBill.TruckBillID"
            strDo = strDo & " and SvcOrderBill.OrderCustomerID = SvcOrderCustomer.OrderCustomerID"
            ' Same outer join, keyed on the customer number, so bills whose customer has no
            ' MTObject name still count.
            strDo = strDo & " and SvcOrderCustomer.CustomerNo *= CustomerObject.ObjectNo"
            strDo = strDo & " group by CustomerObject.ObjectNameC,Year(SvcOrderBill.ShippingDate),datepart(week,SvcOrderBill.ShippingDate)"
            strDo = strDo & " order by CustomerObject.ObjectNameC,GYear,datepart(week,SvcOrderBill.ShippingDate)"
        End If
        If lType = 3 Then
            strDo = strDo & " select SendCompany.ObjectNameC as MyObjName,Year(SvcOrderBill.ShippingDate) as GYear,"
            strDo = strDo & " datepart(week,SvcOrderBill.ShippingDate) AS GWeek,"
            ' Average TrkSatiLevel per group, cast to three decimals. Example: levels 5, 4 and 3
            ' give 12 * 1.0 / 3 = 4.000.
            strDo = strDo & " cast(sum(SvcTruckBill.TrkSatiLevel)*1.0/count(SvcTruckBill.TruckBillID) as numeric(10,3)) AS Rate"
            strDo = strDo & " from SvcOrderBill,SvcTruckBill,SvcOrderCustomer,MTObject as SendCompany"
            strDo = strDo & " where  SvcOrderBill.OrderBillID = SvcTruckBill.OrderBillID"
            strDo = strDo & " and SvcOrderBill.TruckBillID = SvcTruckBill.TruckBillID"
            strDo = strDo & " and SvcOrderBill.OrderCustomerID = SvcOrderCustomer.OrderCustomerID"
            strDo = strDo & " and SvcTruckBill.TruckCompanyNo *= SendCompany.ObjectNo"
            strDo = strDo & " group by SendCompany.ObjectNameC,Year(SvcOrderBill.ShippingDate),datepart(week,SvcOrderBill.ShippingDate)"
            strDo = strDo & " order by SendCompany.ObjectNameC,GYear,datepart(week,SvcOrderBill.ShippingDate)"
        End If
        If lType = 4 Then
            strDo = strDo & " select CustomerObject.ObjectNameC as MyObjName,Year(SvcOrderBill.ShippingDate) as GYear,"
            strDo = strDo & " datepart(week,SvcOrderBill.ShippingDate) AS GWeek,"
            strDo = strDo & " cast(sum(SvcTruckBill.TrkSatiLevel)*1.0/count(SvcTruckBill.TruckBillID) as numeric(10,3)) AS Rate"
            strDo = strDo & " from SvcOrderBill,SvcTruckBill,SvcOrderCustomer,MTObject As CustomerObject"
            strDo = strDo & " where  SvcOrderBill.OrderBillID = SvcTruckBill.OrderBillID"
            strDo = strDo & " and SvcOrderBill.TruckBillID = SvcTruckBill.TruckBillID"
            strDo = strDo & " and SvcOrderBill.OrderCustomerID = SvcOrderCustomer.OrderCustomerID"
            strDo = strDo & " and SvcOrderCustomer.CustomerNo *= CustomerObject.ObjectNo"
            strDo = strDo & " group by CustomerObject.ObjectNameC,Year(SvcOrderBill.ShippingDate),datepart(week,SvcOrderBill.ShippingDate)"
            strDo = strDo & " order by CustomerObject.ObjectNameC,GYear,datepart(week,SvcOrderBill.ShippingDate)"
        End If
        ' SB_AddSQLString combines the query control's condition with the statement before it
        ' runs. The total query below receives the same condition string.
        strDo = G_objService.SB_AddSQLString(strDo, strAttSQL)
        rsSource = G_objService.DB_ExecSelectSQL(strDo, False)

        ' This loop relies on the ORDER BY. Records arrive sorted by name, year and week, so a
        ' change of name or year means a new table row. Because the starting year is -1, the first
        ' record always opens a row.
        Do While Not rsSource.EOF
            If lCurYear <> G_objService.SB_MyVal(rsSource.Fields("GYear").Value) Or strCurObj <> G_objService.SB_MyTrim(rsSource.Fields("MyObjName").Value) Then
                lCurYear = G_objService.SB_MyVal(rsSource.Fields("GYear").Value)
                strCurObj = G_objService.SB_MyTrim(rsSource.Fields("MyObjName").Value)

                datRow = objData.NewRow()
                datRow(0) = strCurObj
                datRow(1) = lCurYear

                ' A new row holds DBNull in every cell, so this loop sets all 55 week cells to 0.
                ' Weeks with no record then show 0 instead of a blank.
                lNum = 2
                Do While lNum <= 56
                    If IsDBNull(datRow(lNum)) Then datRow(lNum) = 0
                    lNum = lNum + 1
                Loop

                ' The row is added before its week cells are filled. Later writes through datRow
                ' still reach the stored row because it is the same object.
                objData.Rows.Add(datRow)
            End If

            ' Example: GWeek 1 maps to index 2 (Week1) and GWeek 53 to index 54 (Week53). Index
            ' 56, Week55, is the highest cell in the table.
            lWeek = G_objService.SB_MyVal(rsSource.Fields("GWeek").Value) + 1

            ' Each name, year and week appears once in the grouped result, so a plain assignment
            ' is enough.
            datRow.Item(lWeek) = G_objService.SB_MyVal(rsSource.Fields("Rate").Value)

            rsSource.MoveNext()
        Loop
        rsSource.Close()

        ' Second pass. The same grouping without the name column gives one rate per year and week.
        ' These rates go into rows named "Total" that follow all the per-name rows.
        lNum = 0
        lCurYear = -1
        strDo = " set datefirst 1" & Environment.NewLine
        strDo = strDo & " select Year(SvcOrderBill.ShippingDate) as GYear,"
        strDo = strDo & " datepart(week,SvcOrderBill.ShippingDate) AS GWeek,"
        ' The Total rows always use the not-level-5 share, whatever lType is. For kinds 3 and 4
        ' they therefore hold a share, not an average.
        strDo = strDo & " cast(sum(case SvcTruckBill.TrkSatiLevel when 5 then 0 else 1 end)*1.0/count(SvcTruckBill.TruckBillID) as numeric(10,2)) AS Rate"
        strDo = strDo & " from SvcOrderBill,SvcTruckBill,SvcOrderCustomer,MTObject as SendCompany"
        strDo = strDo & " where SvcOrderBill.OrderBillID = SvcTruckBill.OrderBillID"
        strDo = strDo & " and SvcOrderBill.TruckBillID = SvcTruckBill.TruckBillID"
        strDo = strDo & " and SvcOrderBill.OrderCustomerID = SvcOrderCustomer.OrderCustomerID"
        strDo = strDo & " and SvcTruckBill.TruckCompanyNo *= SendCompany.ObjectNo"
        strDo = strDo & " group by Year(SvcOrderBill.ShippingDate),datepart(week,SvcOrderBill.ShippingDate)"
        strDo = strDo & " order by GYear,datepart(week,SvcOrderBill.ShippingDate)"
        strDo = G_objService.SB_AddSQLString(strDo, strAttSQL)
        rsSource = G_objService.DB_ExecSelectSQL(strDo, False)

        Do While Not rsSource.EOF
            ' Only a change of year opens a new Total row, since this result has no name column.
            ' strCurObj is cleared here but not read again.
            If lCurYear <> G_objService.SB_MyVal(rsSource.Fields("GYear").Value) Then
                lCurYear = G_objService.SB_MyVal(rsSource.Fields("GYear").Value)
                strCurObj = ""

                datRow = objData.NewRow()
                datRow(0) = "Total"
                datRow(1) = lCurYear

                lNum = 2
                Do While lNum <= 56
                    If IsDBNull(datRow(lNum)) Then datRow(lNum) = 0
                    lNum = lNum + 1
                Loop

                objData.Rows.Add(datRow)
            End If
            lWeek = G_objService.SB_MyVal(rsSource.Fields("GWeek").Value) + 1
            datRow.Item(lWeek) = G_objService.SB_MyVal(rsSource.Fields("Rate").Value)

            rsSource.MoveNext()
        Loop
        rsSource.Close()

        ' If both queries return nothing, the table is empty and MakeToXML adds no root to objXML.
        ' The caller then gets an empty InnerXml.
        MakeToXML(objXML, objData)
        Return objXML
    End Function
    ''' <summary>
    ''' Builds the accident table grouped by TrkAcciSec. It has a leading label row, one row per
    ''' TrkAcciSec value and year with twelve monthly ratios, an empty separator row, then one "总计"
    ''' row per year. Each ratio is the month's count of matching bills divided by a second count
    ''' for the same month, so every month cell runs one extra query.
    ''' </summary>
    Private Function GetProblemDeptNo(ByVal strAttSQL As String, ByVal strAttSQL2 As String) As System.Xml.XmlDocument
        Dim objXML As New XmlDocument()
        Dim objData As New DataTable()

        Dim datRow As DataRow
        Dim lNum, lWeek, lToWeek As Integer
        Dim lCurYear As Integer
        Dim strCurObj, strNewObj As String

        ' Index 0 is the label and 1 the year. Indices 2 to 13 are Month1 to Month12, so month m
        ' goes to index m + 1.
        objData.Columns.Add("ProblemDept", Type.GetType("System.String"))
        objData.Columns.Add("Year", Type.GetType("System.Int32"))
        objData.Columns.Add("Month1", Type.GetType("System.Decimal"))
        objData.Columns.Add("Month2", Type.GetType("System.Decimal"))
        objData.Columns.Add("Month3", Type.GetType("System.Decimal"))
        objData.Columns.Add("Month4", Type.GetType("System.Decimal"))
        objData.Columns.Add("Month5", Type.GetType("System.Decimal"))
        objData.Columns.Add("Month6", Type.GetType("System.Decimal"))
        objData.Columns.Add("Month7", Type.GetType("System.Decimal"))
        objData.Columns.Add("Month8", Type.GetType("System.Decimal"))
        objData.Columns.Add("Month9", Type.GetType("System.Decimal"))
        objData.Columns.Add("Month10", Type.GetType("System.Decimal"))
        objData.Columns.Add("Month11", Type.GetType("System.Decimal"))
        objData.Columns.Add("Month12", Type.GetType("System.Decimal"))

        lNum = 0
        lCurYear = -1
        Dim rsSource, rsChild As ADODB.Recordset
        Dim strDo, strDo2 As String
        strDo = ""
        strDo2 = ""

        ' Counts bills with a non-empty TrkAcciSec, a TrkSatiLevel other than 5 and OBLInnerType
        ' 180, per accident value, year and month of MakingDate. Both the query-control condition
        ' and the type/department condition are added to it.
        strDo = " Select SvcTruckBill.TrkAcciSec,Year(MakingDate) As GYear,Month(SvcOrderBill.MakingDate) AS GMonth,Count(SvcOrderBill.OrderBillID) AS SumCount"
        strDo = strDo & " From SvcOrderBill,SvcTruckBill,SvcOrderCustomer "
        strDo = strDo & " Where SvcTruckBill.TrkAcciSec!='' and SvcTruckBill.TrkSatiLevel!=5 and SvcOrderBill.TruckBillID = SvcTruckBill.TruckBillID"
        strDo = strDo & "  And SvcOrderCustomer.OrderCustomerID=SvcOrderBill.OrderCustomerID And SvcOrderBill.OBLInnerType = 180 And SvcOrderBill.OrderBillID = SvcTruckBill.OrderBillID "
        strDo = strDo & " Group By SvcTruckBill.TrkAcciSec,Year(MakingDate),Month(SvcOrderBill.MakingDate)"
        strDo = strDo & " Order By SvcTruckBill.TrkAcciSec,Year(MakingDate),Month(SvcOrderBill.MakingDate)"
        strDo = G_objService.SB_AddSQLString(strDo, strAttSQL)
        strDo = G_objService.SB_AddSQLString(strDo, strAttSQL2)
        rsSource = G_objService.DB_ExecSelectSQL(strDo, False)
        ' This first row carries only the label text. Its year and month cells stay DBNull.
        datRow = objData.NewRow()
        datRow(0) = "事故部门"
        objData.Rows.Add(datRow)
        Do While Not rsSource.EOF
            ' Same grouping rule as GetWeekXML: sorted input, and a new row whenever the accident
            ' value or the year changes.
            If lCurYear <> G_objService.SB_MyVal(rsSource.Fields("GYear").Value) Or strCurObj <> G_objService.SB_MyTrim(rsSource.Fields("TrkAcciSec").Value) Then
                lCurYear = G_objService.SB_MyVal(rsSource.Fields("GYear").Value)
                strCurObj = G_objService.SB_MyTrim(rsSource.Fields("TrkAcciSec").Value)

                datRow = objData.NewRow()
                datRow(0) = strCurObj
                datRow(1) = lCurYear

                ' Month cells start at 0 so that the += below adds to a number rather than to
                ' DBNull.
                lNum = 2
                Do While lNum <= 13
                    datRow(lNum) = 0
                    lNum = lNum + 1
                Loop

                objData.Rows.Add(datRow)
            End If

            lWeek = G_objService.SB_MyVal(rsSource.Fields("GMonth").Value) + 1
            ' Denominator: all bills of OBLInnerType 180 made in the same month and year. It
            ' leaves out the accident, level and type/department conditions, so it counts every
            ' bill the numerator counted and possibly more, which keeps the ratio between 0 and 1.
            strDo = "Select Count(SvcOrderBill.OrderBillID) AS SumCount From SvcOrderBill,SvcTruckBill,SvcOrderCustomer"
            strDo = strDo & " Where SvcOrderBill.TruckBillID = SvcTruckBill.TruckBillID  And SvcOrderCustomer.OrderCustomerID=SvcOrderBill.OrderCustomerID"
            strDo = strDo & " And SvcOrderBill.OBLInnerType = 180 And SvcOrderBill.OrderBillID = SvcTruckBill.OrderBillID"
            strDo = strDo + " And Month(SvcOrderBill.MakingDate)=" & CStr(G_objService.SB_MyVal(rsSource.Fields("GMonth").Value))
            strDo = strDo + " And Year(SvcOrderBill.MakingDate)=" & CStr(G_objService.SB_MyVal(rsSource.Fields("GYear").Value))
            strDo = G_objService.SB_AddSQLString(strDo, strAttSQL)
            rsChild = G_objService.DB_ExecSelectSQL(strDo, False)
            If Not rsChild.EOF Then
                ' Round(x * 10000) / 10000 keeps four decimals. Example: 1 bill out of 3 gives
                ' 0.33333 * 10000 = 3333.33, which rounds to 3333, giving 0.3333. Math.Round
                ' rounds exact halves to the even neighbour by default. Item returns Object, so
                ' this += is resolved at run time.
                datRow.Item(lWeek) += Round((G_objService.SB_MyVal(rsSource.Fields("SumCount").Value)) / (G_objService.SB_MyVal(rsChild.Fields("SumCount").Value)) * 10000) / 10000
            End If
            ' A new child recordset is opened for every source record, so each one is closed
            ' before moving on.
            rsChild.Close()
            rsSource.MoveNext()
        Loop
        rsSource.Close()
        ' An all-empty row separates the per-accident rows from the yearly totals.
        datRow = objData.NewRow()
        objData.Rows.Add(datRow)

        lNum = 0
        lCurYear = -1
        ' The totals group by the ShippingDate month, not the MakingDate month used above. They
        ' apply fixed lower limits to both ShippingDate and MakingDate and drop the OBLInnerType
        ' filter.
        strDo = " Select Year(ShippingDate) As GYear,Month(SvcOrderBill.ShippingDate) AS GWeek,Count(SvcOrderBill.OrderBillID) AS SumCount"
        strDo = strDo & " From SvcOrderBill,SvcTruckBill,SvcOrderCustomer"
        strDo = strDo & " Where SvcTruckBill.TrkAcciSec!='' and SvcTruckBill.TrkSatiLevel!=5 and SvcOrderBill.TruckBillID = SvcTruckBill.TruckBillID And SvcOrderCustomer.OrderCustomerID=SvcOrderBill.OrderCustomerID"
        strDo = strDo + " And ShippingDate>'1910-01-01' and SvcOrderBill.MakingDate > '2009-09-14'"
        strDo = strDo & " Group By Year(ShippingDate),Month(SvcOrderBill.ShippingDate)"
        strDo = strDo & " Order By Year(ShippingDate),Month(SvcOrderBill.ShippingDate)"
        strDo = G_objService.SB_AddSQLString(strDo, strAttSQL)
        strDo = G_objService.SB_AddSQLString(strDo, strAttSQL2)
        rsSource = G_objService.DB_ExecSelectSQL(strDo, False)
        Do While Not rsSource.EOF
            If lCurYear <> G_objService.SB_MyVal(rsSource.Fields("GYear").Value) Then
                lCurYear = G_objService.SB_MyVal(rsSource.Fields("GYear").Value)
                datRow = objData.NewRow()
                datRow(0) = "总计"
                datRow(1) = lCurYear

                lNum = 2
                Do While lNum <= 13
                    datRow(lNum) = 0
                    lNum = lNum + 1
                Loop

                objData.Rows.Add(datRow)
            End If

            lWeek = G_objService.SB_MyVal(rsSource.Fields("GWeek").Value) + 1
            ' Denominator for the totals: every bill shipped in that month and year, under the
            ' same date limits and the query-control condition only.
            strDo = "Select Count(SvcOrderBill.OrderBillID) AS SumCount From SvcOrderBill,SvcTruckBill,SvcOrderCustomer "
            strDo = strDo & " Where SvcOrderBill.TruckBillID = SvcTruckBill.TruckBillID And SvcOrderCustomer.OrderCustomerID=SvcOrderBill.OrderCustomerID"
            strDo = strDo & " And ShippingDate>'1910-01-01' and SvcOrderBill.MakingDate > '2009-09-14'"
            strDo = strDo + " And Month(SvcOrderBill.ShippingDate)=" & CStr(G_objService.SB_MyVal(rsSource.Fields("GWeek").Value))
            strDo = strDo + " And Year(SvcOrderBill.ShippingDate)=" & CStr(G_objService.SB_MyVal(rsSource.Fields("GYear").Value))
            strDo = G_objService.SB_AddSQLString(strDo, strAttSQL)
            rsChild = G_objService.DB_ExecSelectSQL(strDo, False)
            If Not rsChild.EOF Then
                datRow.Item(lWeek) += Round((G_objService.SB_MyVal(rsSource.Fields("SumCount").Value)) / (G_objService.SB_MyVal(rsChild.Fields("SumCount").Value)) * 10000) / 10000
            End If
            rsChild.Close()
            rsSource.MoveNext()
        Loop
        rsSource.Close()
        MakeToXML(objXML, objData)
        Return objXML
    End Function
    ''' <summary>
    ''' Builds a second accident table, also grouped by TrkAcciSec. It has rows per accident value
    ''' and year, an empty separator, then yearly "总计" rows. Unlike GetProblemDeptNo, it has no
    ''' leading label row, every count goes by ShippingDate month under the two date limits, and
    ''' there is no OBLInnerType filter.
    ''' </summary>
    Private Function GetProblemReason(ByVal strAttSQL As String, ByVal strAttSQL2 As String) As System.Xml.XmlDocument
        Dim objXML As New XmlDocument()
        Dim objData As New DataTable()

        Dim datRow As DataRow
        Dim lNum, lWeek, lToWeek As Integer
        Dim lCurYear As Integer
        Dim strCurObj, strNewObj As String

        objData.Columns.Add("ProblemDept", Type.GetType("System.String"))
        objData.Columns.Add("Year", Type.GetType("System.Int32"))
        objData.Columns.Add("Month1", Type.GetType("System.Decimal"))
        objData.Columns.Add("Month2", Type.GetType("System.Decimal"))
        objData.Columns.Add("Month3", Type.GetType("System.Decimal"))
        objData.Columns.Add("Month4", Type.GetType("System.Decimal"))
        objData.Columns.Add("Month5", Type.GetType("System.Decimal"))
        objData.Columns.Add("Month6", Type.GetType("System.Decimal"))
        objData.Columns.Add("Month7", Type.GetType("System.Decimal"))
        objData.Columns.Add("Month8", Type.GetType("System.Decimal"))
        objData.Columns.Add("Month9", Type.GetType("System.Decimal"))
        objData.Columns.Add("Month10", Type.GetType("System.Decimal"))
        objData.Columns.Add("Month11", Type.GetType("System.Decimal"))
        objData.Columns.Add("Month12", Type.GetType("System.Decimal"))

        lNum = 0
        lCurYear = -1
        Dim rsSource, rsChild As ADODB.Recordset
        Dim strDo, strDo2 As String
        strDo = ""
        strDo2 = ""
        lNum = 0
        lCurYear = -1
        ' Numerator per accident value, year and shipping month: bills with a non-empty TrkAcciSec
        ' and a level other than 5, filtered by both condition strings.
        strDo = " Select SvcTruckBill.TrkAcciSec,Year(ShippingDate) As GYear,Month(SvcOrderBill.ShippingDate) AS GWeek,Count(SvcOrderBill.OrderBillID)AS SumCount "
        strDo = strDo & " From SvcOrderBill,SvcTruckBill,SvcOrderCustomer "
        strDo = strDo & " Where SvcTruckBill.TrkAcciSec!='' and SvcTruckBill.TrkSatiLevel!=5 and SvcOrderBill.TruckBillID = SvcTruckBill.TruckBillID"
        strDo = strDo & " And ShippingDate>'1910-01-01' and SvcOrderBill.MakingDate > '2009-09-14' And SvcOrderCustomer.OrderCustomerID=SvcOrderBill.OrderCustomerID"
        strDo = strDo & " Group By SvcTruckBill.TrkAcciSec,Year(ShippingDate),Month(SvcOrderBill.ShippingDate) "
        strDo = strDo & " Order By SvcTruckBill.TrkAcciSec,Year(ShippingDate),Month(SvcOrderBill.ShippingDate)"
        strDo = G_objService.SB_AddSQLString(strDo, strAttSQL)
        strDo = G_objService.SB_AddSQLString(strDo, strAttSQL2)
        rsSource = G_objService.DB_ExecSelectSQL(strDo, False)
        Do While Not rsSource.EOF
            If lCurYear <> G_objService.SB_MyVal(rsSource.Fields("GYear").Value) Or strCurObj <> G_objService.SB_MyTrim(rsSource.Fields("TrkAcciSec").Value) Then
                lCurYear = G_objService.SB_MyVal(rsSource.Fields("GYear").Value)
                strCurObj = G_objService.SB_MyTrim(rsSource.Fields("TrkAcciSec").Value)

                datRow = objData.NewRow()
                datRow(0) = strCurObj
                datRow(1) = lCurYear

                lNum = 2
                Do While lNum <= 13
                    datRow(lNum) = 0
                    lNum = lNum + 1
                Loop

                objData.Rows.Add(datRow)
            End If
            lWeek = G_objService.SB_MyVal(rsSource.Fields("GWeek").Value) + 1
            ' Denominator: all bills shipped in that month and year under the same date limits and
            ' the query-control condition. The accident, level and type/department conditions are
            ' left out, so the ratio stays between 0 and 1.
            strDo = "Select Count(SvcOrderBill.OrderBillID)AS SumCount From SvcOrderBill,SvcTruckBill,SvcOrderCustomer "
            strDo = strDo & " Where SvcOrderBill.OrderCustomerID = SvcOrderCustomer.OrderCustomerID And  SvcOrderBill.TruckBillID = SvcTruckBill.TruckBillID"
            strDo = strDo & " And ShippingDate>'1910-01-01'  and SvcOrderBill.MakingDate > '2009-09-14'"
            strDo = strDo + " And Month(SvcOrderBill.ShippingDate)=" & CStr(G_objService.SB_MyVal(rsSource.Fields("GWeek").Value))
            strDo = strDo + " And Year(SvcOrderBill.ShippingDate)=" & CStr(G_objService.SB_MyVal(rsSource.Fields("GYear").Value))
            strDo = G_objService.SB_AddSQLString(strDo, strAttSQL)
            rsChild = G_objService.DB_ExecSelectSQL(strDo, False)

            ' If the child recordset has no row, the cell keeps its starting 0.
            If Not rsChild.EOF Then
                datRow.Item(lWeek) += Round((G_objService.SB_MyVal(rsSource.Fields("SumCount").Value)) / (G_objService.SB_MyVal(rsChild.Fields("SumCount").Value)) * 10000) / 10000
            End If
            rsChild.Close()
            rsSource.MoveNext()
        Loop
        rsSource.Close()
        ' Empty separator row between the per-accident rows and the totals.
        datRow = objData.NewRow()
        objData.Rows.Add(datRow)


        lNum = 0
        lCurYear = -1
        ' Yearly totals: the same numerator as above, without grouping by accident value.
        strDo = " Select Year(ShippingDate) As GYear,Month(SvcOrderBill.ShippingDate) AS GWeek,Count(SvcOrderBill.OrderBillID)AS SumCount "
        strDo = strDo & " From SvcOrderBill,SvcTruckBill,SvcOrderCustomer "
        strDo = strDo & " Where SvcTruckBill.TrkAcciSec!='' and SvcTruckBill.TrkSatiLevel!=5 and  SvcOrderBill.TruckBillID = SvcTruckBill.TruckBillID And SvcOrderCustomer.OrderCustomerID=SvcOrderBill.OrderCustomerID"
        strDo = strDo & " And ShippingDate>'1910-01-01' and SvcOrderBill.MakingDate > '2009-09-14'"
        strDo = strDo & " Group By Year(ShippingDate),Month(SvcOrderBill.ShippingDate) "
        strDo = strDo & " Order By Year(ShippingDate),Month(SvcOrderBill.ShippingDate)"
        strDo = G_objService.SB_AddSQLString(strDo, strAttSQL)
        strDo = G_objService.SB_AddSQLString(strDo, strAttSQL2)
        rsSource = G_objService.DB_ExecSelectSQL(strDo, False)

        Do While Not rsSource.EOF
            If lCurYear <> G_objService.SB_MyVal(rsSource.Fields("GYear").Value) Then
                lCurYear = G_objService.SB_MyVal(rsSource.Fields("GYear").Value)

                datRow = objData.NewRow()
                datRow(0) = "总计"
                datRow(1) = lCurYear

                lNum = 2
                Do While lNum <= 13
                    datRow(lNum) = 0
                    lNum = lNum + 1
                Loop

                objData.Rows.Add(datRow)
            End If

            ' Same per-month denominator and four-decimal rounding as the per-accident section.
            lWeek = G_objService.SB_MyVal(rsSource.Fields("GWeek").Value) + 1
            strDo = "Select Count(SvcOrderBill.OrderBillID)AS SumCount From SvcOrderBill,SvcTruckBill,SvcOrderCustomer "
            strDo = strDo & " Where  SvcOrderBill.TruckBillID = SvcTruckBill.TruckBillID And SvcOrderCustomer.OrderCustomerID=SvcOrderBill.OrderCustomerID"
            strDo = strDo & " And ShippingDate>'1910-01-01' and SvcOrderBill.MakingDate > '2009-09-14'"
            strDo = strDo + " And Month(SvcOrderBill.ShippingDate)=" & CStr(G_objService.SB_MyVal(rsSource.Fields("GWeek").Value))
            strDo = strDo + " And Year(SvcOrderBill.ShippingDate)=" & CStr(G_objService.SB_MyVal(rsSource.Fields("GYear").Value))
            strDo = G_objService.SB_AddSQLString(strDo, strAttSQL)
            rsChild = G_objService.DB_ExecSelectSQL(strDo, False)
            If Not rsChild.EOF Then
                datRow.Item(lWeek) += Round((G_objService.SB_MyVal(rsSource.Fields("SumCount").Value)) / (G_objService.SB_MyVal(rsChild.Fields("SumCount").Value)) * 10000) / 10000
            End If
            rsChild.Close()
            rsSource.MoveNext()
        Loop
        rsSource.Close()

        MakeToXML(objXML, objData)
        Return objXML
    End Function
    ''' <summary>
    ''' Builds the monthly customer receivable table. For each customer name and year it sums
    ''' FeeAmount over fees with CreditDebitType 1 and ReceiveFlag 0 by shipping month, and keeps a
    ''' running total in the last column.
    ''' </summary>
    Private Function GetCusAccXML(ByVal strAttSQL As String) As System.Xml.XmlDocument
        Dim objXML As New XmlDocument()
        Dim objData As New DataTable()

        Dim datRow As DataRow
        Dim lNum, lWeek, lToWeek As Integer
        Dim lCurYear As Integer
        Dim strCurObj As String

        objData.Columns.Add("Customer", Type.GetType("System.String"))
        objData.Columns.Add("Year", Type.GetType("System.Int32"))
        objData.Columns.Add("Month1", Type.GetType("System.Decimal"))
        objData.Columns.Add("Month2", Type.GetType("System.Decimal"))
        objData.Columns.Add("Month3", Type.GetType("System.Decimal"))
        objData.Columns.Add("Month4", Type.GetType("System.Decimal"))
        objData.Columns.Add("Month5", Type.GetType("System.Decimal"))
        objData.Columns.Add("Month6", Type.GetType("System.Decimal"))
        objData.Columns.Add("Month7", Type.GetType("System.Decimal"))
        objData.Columns.Add("Month8", Type.GetType("System.Decimal"))
        objData.Columns.Add("Month9", Type.GetType("System.Decimal"))
        objData.Columns.Add("Month10", Type.GetType("System.Decimal"))
        objData.Columns.Add("Month11", Type.GetType("System.Decimal"))
        objData.Columns.Add("Month12", Type.GetType("System.Decimal"))
        objData.Columns.Add("TTL", Type.GetType("System.Decimal"))

        lNum = 0
        lCurYear = -1
        Dim rsSource As ADODB.Recordset
        Dim strDo, strDo2 As String
        strDo = ""
        ' Only bills with a non-empty CustomerNo, RDFlag 1 and both date limits are summed. The *=
        ' join keeps customers without an MTObject name under a null name.
        strDo = " Select CustomerObject.ObjectNameC,Year(ShippingDate) As GYear,Month(ShippingDate) AS GMonth,sum(SvcOrderFee.FeeAmount) AS SumCount "
        strDo = strDo & " From SvcOrderBill,SvcOrderCustom,SvcOrderCustomer,SvcOrderProfit,MTObject As CustomerObject,SvcOrderFee "
        strDo = strDo & " Where SvcOrderBill.OrderProfitID= SvcOrderProfit.OrderProfitID And len(SvcOrderCustomer.CustomerNo) > 0 and SvcOrderBill.OrderCustomID = SvcOrderCustom.OrderCustomID"
        strDo = strDo & " And SvcOrderCustomer.CustomerNo *= CustomerObject.ObjectNo And SvcOrderFee.OrderBillID=SvcOrderBill.OrderBillID And SvcOrderFee.CreditDebitType=1 And SvcOrderFee.ReceiveFlag=0"
        strDo = strDo & " And ShippingDate>'1910-01-01' and SvcOrderCustom.RDFlag = 1 and SvcOrderBill.MakingDate > '2009-09-14' And SvcOrderCustomer.OrderCustomerID=SvcOrderBill.OrderCustomerID"
        strDo = strDo & " Group By CustomerObject.ObjectNameC,Year(ShippingDate),Month(ShippingDate) "
        strDo = strDo & " Order By CustomerObject.ObjectNameC,Year(ShippingDate),Month(ShippingDate)"
        strDo = G_objService.SB_AddSQLString(strDo, strAttSQL)
        rsSource = G_objService.DB_ExecSelectSQL(strDo, False)
        Do While Not rsSource.EOF
            If lCurYear <> G_objService.SB_MyVal(rsSource.Fields("GYear").Value) Or strCurObj <> G_objService.SB_MyTrim(rsSource.Fields("ObjectNameC").Value) Then
                lCurYear = G_objService.SB_MyVal(rsSource.Fields("GYear").Value)
                strCurObj = G_objService.SB_MyTrim(rsSource.Fields("ObjectNameC").Value)

                datRow = objData.NewRow()
                datRow(0) = strCurObj
                datRow(1) = lCurYear

                lNum = 2
                ' Indices 2 to 14 cover Month1 to Month12 plus TTL, so all thirteen value cells
                ' start at 0.
                Do While lNum <= 14
                    datRow(lNum) = 0
                    lNum = lNum + 1
                Loop

                objData.Rows.Add(datRow)
            End If

            ' Example: a March record adds its sum to index 4 (Month3) and the same amount to
            ' index 14 (TTL). A customer with 100 in March and 50 in May ends with TTL 150.
            lWeek = G_objService.SB_MyVal(rsSource.Fields("GMonth").Value) + 1
            datRow.Item(lWeek) += G_objService.SB_MyVal(rsSource.Fields("SumCount").Value)
            datRow.Item(14) += G_objService.SB_MyVal(rsSource.Fields("SumCount").Value)
            rsSource.MoveNext()
        Loop
        rsSource.Close()
        MakeToXML(objXML, objData)
        Return objXML
    End Function
    ''' <summary>
    ''' Same layout and steps as GetCusAccXML, but it sums fees with ReceiveFlag 1, so the two
    ''' reports divide the same fees by that flag.
    ''' </summary>
    Private Function GetCusAccOverXML(ByVal strAttSQL As String) As System.Xml.XmlDocument
        Dim objXML As New XmlDocument()
        Dim objData As New DataTable()

        Dim datRow As DataRow
        Dim lNum, lWeek, lToWeek As Integer
        Dim lCurYear As Integer
        Dim strCurObj As String

        objData.Columns.Add("Customer", Type.GetType("System.String"))
        objData.Columns.Add("Year", Type.GetType("System.Int32"))
        objData.Columns.Add("Month1", Type.GetType("System.Decimal"))
        objData.Columns.Add("Month2", Type.GetType("System.Decimal"))
        objData.Columns.Add("Month3", Type.GetType("System.Decimal"))
        objData.Columns.Add("Month4", Type.GetType("System.Decimal"))
        objData.Columns.Add("Month5", Type.GetType("System.Decimal"))
        objData.Columns.Add("Month6", Type.GetType("System.Decimal"))
        objData.Columns.Add("Month7", Type.GetType("System.Decimal"))
        objData.Columns.Add("Month8", Type.GetType("System.Decimal"))
        objData.Columns.Add("Month9", Type.GetType("System.Decimal"))
        objData.Columns.Add("Month10", Type.GetType("System.Decimal"))
        objData.Columns.Add("Month11", Type.GetType("System.Decimal"))
        objData.Columns.Add("Month12", Type.GetType("System.Decimal"))
        objData.Columns.Add("TTL", Type.GetType("System.Decimal"))

        lNum = 0
        lCurYear = -1
        Dim rsSource As ADODB.Recordset
        Dim strDo, strDo2 As String
        strDo = ""
        strDo = " Select CustomerObject.ObjectNameC,Year(ShippingDate) As GYear,Month(ShippingDate) AS GMonth,sum(SvcOrderFee.FeeAmount) AS SumCount "
        strDo = strDo & " From SvcOrderBill,SvcOrderCustom,SvcOrderCustomer,SvcOrderProfit,MTObject As CustomerObject,SvcOrderFee "
        strDo = strDo & " Where SvcOrderBill.OrderProfitID= SvcOrderProfit.OrderProfitID And len(SvcOrderCustomer.CustomerNo) > 0 and SvcOrderBill.OrderCustomID = SvcOrderCustom.OrderCustomID"
        ' The only difference from GetCusAccXML's statement is ReceiveFlag=1 in place of 0.
        strDo = strDo & " And SvcOrderCustomer.CustomerNo *= CustomerObject.ObjectNo And SvcOrderFee.OrderBillID=SvcOrderBill.OrderBillID And SvcOrderFee.CreditDebitType=1 And SvcOrderFee.ReceiveFlag=1"
        strDo = strDo & " And ShippingDate>'1910-01-01' and SvcOrderCustom.RDFlag = 1 and SvcOrderBill.MakingDate > '2009-09-14' And SvcOrderCustomer.OrderCustomerID=SvcOrderBill.OrderCustomerID"
        strDo = strDo & " Group By CustomerObject.ObjectNameC,Year(ShippingDate),Month(ShippingDate) "
        strDo = strDo & " Order By CustomerObject.ObjectNameC,Year(ShippingDate),Month(ShippingDate)"
        strDo = G_objService.SB_AddSQLString(strDo, strAttSQL)
        rsSource = G_objService.DB_ExecSelectSQL(strDo, False)
        Do While Not rsSource.EOF
            If lCurYear <> G_objService.SB_MyVal(rsSource.Fields("GYear").Value) Or strCurObj <> G_objService.SB_MyTrim(rsSource.Fields("ObjectNameC").Value) Then
                lCurYear = G_objService.SB_MyVal(rsSource.Fields("GYear").Value)
                strCurObj = G_objService.SB_MyTrim(rsSource.Fields("ObjectNameC").Value)

                datRow = objData.NewRow()
                datRow(0) = strCurObj
                datRow(1) = lCurYear

                lNum = 2
                Do While lNum <= 14
                    datRow(lNum) = 0
                    lNum = lNum + 1
                Loop

                objData.Rows.Add(datRow)
            End If

            lWeek = G_objService.SB_MyVal(rsSource.Fields("GMonth").Value) + 1
            datRow.Item(lWeek) += G_objService.SB_MyVal(rsSource.Fields("SumCount").Value)
            datRow.Item(14) += G_objService.SB_MyVal(rsSource.Fields("SumCount").Value)
            rsSource.MoveNext()
        Loop
        rsSource.Close()

        MakeToXML(objXML, objData)
        Return objXML
    End Function

    ''' <summary>
    ''' Converts a DataTable into one Recordset root element on oXML. Each table row becomes a RowN
    ''' element, each column in the chosen range becomes a C child named by its column index, and a
    ''' RowsCount attribute is set. Returns True when it adds the element. Returns False and leaves
    ''' oXML untouched when the table has no rows. oXML must not have a root yet, because an
    ''' XmlDocument accepts only one document element.
    ''' </summary>
    Public Function MakeToXML(ByRef oXML As System.Xml.XmlDocument, ByRef oData As System.Data.DataTable, Optional ByVal bWithHead As Boolean = False, Optional ByVal lColFrom As Integer = -1, Optional ByVal lColTo As Integer = -1) As Boolean
        Dim rnt As Boolean = False
        Dim lNum, lNum2, lColIndex As Integer
        Dim objAttr As System.Xml.XmlAttribute
        Dim objNode As System.Xml.XmlNode
        Dim objXMLRecordset As System.Xml.XmlElement
        Dim objRow As System.Xml.XmlNode

        If oData.Rows.Count > 0 Then
            lNum = 0
            ' A negative lColFrom means start at the first column. A negative or too-large lColTo
            ' means the last column. Example: with 15 columns, lColTo 20 becomes 14.
            If lColFrom < 0 Then lColFrom = 0
            If lColTo < 0 Or lColTo >= oData.Columns.Count Then lColTo = oData.Columns.Count - 1

            objXMLRecordset = oXML.CreateElement("Recordset")

            ' With a header, Row0 holds the column captions and the data rows shift down by one.
            ' Example: 3 data rows give Row0 to Row3 and RowsCount 4.
            If bWithHead Then
                lNum = 1
                '输出表头
                objRow = oXML.CreateNode(System.Xml.XmlNodeType.Element, "Row" & Trim(CStr(0)), "")
                For lColIndex = lColFrom To lColTo
                    ' Element names use the absolute column index, so lColFrom 2 makes the first
                    ' child C2, not C0.
                    objNode = oXML.CreateNode(System.Xml.XmlNodeType.Element, "C" & Trim(CStr(lColIndex)), "")
                    objNode.InnerText = oData.Columns(lColIndex).Caption
                    objRow.AppendChild(objNode)
                Next
                objXMLRecordset.AppendChild(objRow)
            End If

            For lNum2 = 0 To oData.Rows.Count - 1
                objRow = oXML.CreateNode(System.Xml.XmlNodeType.Element, "Row" & Trim(CStr(lNum2 + lNum)), "")
                For lColIndex = lColFrom To lColTo
                    objNode = oXML.CreateNode(System.Xml.XmlNodeType.Element, "C" & Trim(CStr(lColIndex)), "")
                    ' Each cell value is passed through SB_MyTrim before it becomes element text.
                    objNode.InnerText = G_objService.SB_MyTrim(oData.Rows(lNum2).Item(lColIndex))
                    objRow.AppendChild(objNode)
                Next
                objXMLRecordset.AppendChild(objRow)
            Next
            ' RowsCount includes the header row when there is one, so it always equals the number
            ' of RowN elements.
            objAttr = oXML.CreateAttribute("RowsCount")
            objAttr.Value = Trim(CStr(oData.Rows.Count + lNum))
            objXMLRecordset.Attributes.SetNamedItem(objAttr)

            ' The root is attached to the document last, so nothing reaches oXML when the table is
            ' empty.
            oXML.AppendChild(objXMLRecordset)
            rnt = True
        End If
        Return rnt
    End Function
End Class
