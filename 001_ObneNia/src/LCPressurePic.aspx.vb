Imports dotnetCHARTING
Imports ADODB
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Web.UI.WebControls
Partial Public Class LCPressurePic
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' Extra SQL text passed through DrawBloodPressurePre and GetBloodPressureDataPre and appended
    ''' right after the WareHouseNo='00028' filter; Page_Load leaves it as initialized.
    ''' </summary>
    Public newsql As String = ""
    ''' <summary>
    ''' Parsed from the Type query parameter; only 1, 2 or 3 make GetBloodPressureDataPre query and
    ''' fill the series, and any other value yields a series with no elements.
    ''' </summary>
    Public lType As Integer
    ''' <summary>
    ''' Read from the Title parameter in GetBloodPressureDataPre and used as the series name.
    ''' </summary>
    Public strTitle As String = ""
    Dim oSvc As New CalvoBex.SysServer

    Private Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
        m_bCheckLogin = False
    End Sub

    ''' <summary>
    ''' Draws the chart on every request, including postbacks, whatever Type holds; the Select Case
    ''' branches run nothing.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        lType = G_objService.SB_MyVal(Request("Type"))

        Select Case lType
            Case 1

            Case 2

            Case 3

        End Select

        DrawBloodPressurePre(newsql)
    End Sub

    ''' <summary>
    ''' Sets the size, format and look of the pre chart and adds the one-series collection built
    ''' from the location counts.
    ''' </summary>
    Sub DrawBloodPressurePre(ByVal drawsql_pre As String)
        '此方法实现画图的效果

        '一下为画图的基本属性
        pre.ImageFormat = ImageFormat.PNG
        pre.TempDirectory = "ChartImages"
        pre.Width = Unit.Pixel(500)
        pre.Height = Unit.Pixel(300)


        pre.Type = ChartType.Combo
        pre.Series.Type = SeriesType.StackedBar
        pre.DefaultSeries.Type = SeriesType.Bar
        pre.Series.Name = "Average"
        pre.SeriesCollection.Add(GetBloodPressureDataPre(drawsql_pre))
        pre.DefaultSeries.DefaultElement.ShowValue = True
        pre.ShadingEffect = True
        pre.Use3D = False
        pre.DefaultSeries.DefaultElement.Transparency = 20
        '饼状图中显示的数据
        pre.PieLabelMode = PieLabelMode.YPercent
    End Sub

    ''' <summary>
    ''' Opens a connection from connection string 0, fills one Series named after Title with five
    ''' count elements, closes the connection and returns it in a new collection.
    ''' </summary>
    Function GetBloodPressureDataPre(ByVal getsql_pre As String) As SeriesCollection
        Dim oConn_pre As OleDb.OleDbConnection
        Dim mySer_pre As Series
        Dim theData_pre As DataTable
        Dim theSers_pre As SeriesCollection
        Dim ElemVent_pre As Element
        Dim i_pre As Integer
        Dim theConn_pre As String

        lType = G_objService.SB_MyVal(Request("Type"))

        strTitle = G_objService.SB_MyTrim(Request("Title"))

        theConn_pre = oSvc.Sys_ConnString(0)

        oConn_pre = New OleDb.OleDbConnection(theConn_pre)
        oConn_pre.Open()
        Try

        theData_pre = New DataTable
        theSers_pre = New SeriesCollection


        mySer_pre = New Series()
        mySer_pre.Name = strTitle

        ' All three branches are identical; each element then gets its own name and colour from
        ' SetColor.
        Select Case lType
            Case 1
                mySer_pre.DefaultElement.Color = Color.Red
                ' Passes 0 as the hour selector, which matches no case in PrcBloodPressurePre, so
                ' locations are counted without any hour-of-day condition.
                theData_pre = PrcBloodPressurePre(oConn_pre, getsql_pre, 0)
                For i_pre = 0 To 4
                    ElemVent_pre = New Element
                    ' Row 0 always exists because PrcBloodPressurePre adds exactly one row;
                    ' element i takes count column i, e.g. statuses 0,0,1,100 give elements
                    ' 2,1,1,0,0.
                    ElemVent_pre.YValue = theData_pre.Rows(0)(i_pre)
                    SetColor(ElemVent_pre, i_pre)
                    mySer_pre.Elements.Add(ElemVent_pre)
                Next
            Case 2
                mySer_pre.DefaultElement.Color = Color.Red
                theData_pre = PrcBloodPressurePre(oConn_pre, getsql_pre, 0)
                For i_pre = 0 To 4
                    ElemVent_pre = New Element
                    ElemVent_pre.YValue = theData_pre.Rows(0)(i_pre)
                    SetColor(ElemVent_pre, i_pre)
                    mySer_pre.Elements.Add(ElemVent_pre)
                Next
            Case 3
                mySer_pre.DefaultElement.Color = Color.Red
                theData_pre = PrcBloodPressurePre(oConn_pre, getsql_pre, 0)
                For i_pre = 0 To 4
                    ElemVent_pre = New Element
                    ElemVent_pre.YValue = theData_pre.Rows(0)(i_pre)
                    SetColor(ElemVent_pre, i_pre)
                    mySer_pre.Elements.Add(ElemVent_pre)
                Next
        End Select

        theSers_pre.Add(mySer_pre)

        Finally
            oConn_pre.Close()
        End Try
        Return theSers_pre
    End Function


    ''' <summary>
    ''' Counts warehouse 00028's MTLocation rows by LCStatus into one row of five Double columns for
    ''' statuses 0, 1, 100, 3 and 4; the lType parameter shadows the page field.
    ''' </summary>
    Function PrcBloodPressurePre(ByVal oConn_pre As System.Data.OleDb.OleDbConnection, ByVal addsql_pre As String, ByVal lType As Integer) As DataTable
        Dim theDT_pre As DataTable
        Dim oDR_pre As DataRow
        Dim oCmd_pre As System.Data.OleDb.OleDbCommand
        Dim oReader_pre As System.Data.OleDb.OleDbDataReader
        Dim strSQL_pre As String
        Dim mycolumn_pre As Double
        Dim indexcolumn_pre As Integer
        Dim addsql_pre_date As String = ""

        theDT_pre = New DataTable
        theDT_pre.Columns.Add("M_1", Type.GetType("System.Double"))
        theDT_pre.Columns.Add("M_2", Type.GetType("System.Double"))
        theDT_pre.Columns.Add("M_3", Type.GetType("System.Double"))
        theDT_pre.Columns.Add("M_4", Type.GetType("System.Double"))
        theDT_pre.Columns.Add("M_5", Type.GetType("System.Double"))


        ' Limits DataRecvDate to hours 8-11, 12-17 or 18-23 for 1, 2 and 3; any other value adds
        ' nothing.
        Select Case lType
            Case 1
                addsql_pre_date = " And (DATEPART(Hour,DataRecvDate)>=8 And DATEPART(Hour,DataRecvDate)<12)"
            Case 2
                addsql_pre_date = " And (DATEPART(Hour,DataRecvDate)>=12 And DATEPART(Hour,DataRecvDate)<18)"
            Case 3
                addsql_pre_date = " And DATEPART(Hour,DataRecvDate)>=18 "
        End Select


        ' addsql_pre is appended as-is after the warehouse filter, so any text in it must begin
        ' with a space and a connector such as And.
        strSQL_pre = "Select LCStatus from MTLocation Where WareHouseNo='00028'" + addsql_pre + addsql_pre_date
        oCmd_pre = New System.Data.OleDb.OleDbCommand(strSQL_pre, oConn_pre)
        oReader_pre = oCmd_pre.ExecuteReader
        Try
        oDR_pre = theDT_pre.NewRow
        ' New DataRow fields are DBNull, so each count is zeroed first for the increment below to
        ' work; a warehouse with no locations returns all zeros.
        oDR_pre(0) = 0
        oDR_pre(1) = 0
        oDR_pre(2) = 0
        oDR_pre(3) = 0
        oDR_pre(4) = 0

        mycolumn_pre = -1
        indexcolumn_pre = 0

        ' LCStatus must be numeric and not NULL, since GetValue's result is converted to Double.
        While oReader_pre.Read
            mycolumn_pre = oReader_pre.GetValue(0)

            ' A status outside 0, 1, 3, 4 and 100 matches no column and is not counted.
            indexcolumn_pre = -1
            If mycolumn_pre = 0 Then
                indexcolumn_pre = 0
            ElseIf mycolumn_pre = 1 Then
                indexcolumn_pre = 1
            ElseIf mycolumn_pre = 3 Then
                indexcolumn_pre = 3
            ElseIf mycolumn_pre = 4 Then
                indexcolumn_pre = 4
            ElseIf mycolumn_pre = 100 Then
                indexcolumn_pre = 2
            End If
            If indexcolumn_pre >= 0 Then
                oDR_pre(indexcolumn_pre) = oDR_pre(indexcolumn_pre) + 1
            End If
        End While
        theDT_pre.Rows.Add(oDR_pre)
        Finally
            oReader_pre.Close()
            oCmd_pre.Dispose()
        End Try
        Return theDT_pre
    End Function
    ''' <summary>
    ''' Names and colours an element by its count column index; index 2 holds status 100, and
    ''' indexes outside 0-4 leave the element untouched.
    ''' </summary>
    Sub SetColor(ByVal set_element As Element, ByVal set_int As Integer)
        Select Case set_int
            Case 0
                set_element.Name = "可用库位"
                set_element.Color = Color.FromArgb(0, 255, 0)
            Case 1
                set_element.Name = "已用库位"
                set_element.Color = Color.FromArgb(254, 46, 100)
            Case 2
                set_element.Name = "已配库位"
                set_element.Color = Color.FromArgb(255, 255, 0)
            Case 3
                set_element.Name = "保留库位"
                set_element.Color = Color.FromArgb(132, 132, 132)
            Case 4
                set_element.Name = "损坏库位"
                set_element.Color = Color.FromArgb(255, 0, 0)
        End Select
    End Sub

End Class
