Imports System
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Data
Imports CalvoBex

''' <summary>
''' Shows the thirteen positions of a product barcode layout in a list view, and streams a text file
''' of sample barcode lines on request. Page_Load sets the list's column captions and binds the
''' table that getData builds in code, so no database is read for the list. The download handler
''' skips normal page rendering: it clears the response, writes 101 lines and ends the request. The
''' caption string and the getData columns must stay in the same order, since both describe the same
''' six columns.
''' </summary>
Public Class TMSABarCodeList
    Inherits WelraVio.SysPageBase

    Public m_Test As String = "just do it"
    Public type As Integer
    Public strCaption As String
    Public lType As Integer
    Public strDepNo As String
    ''' <summary>
    ''' Runs on every request, postbacks included, so the table is rebuilt and rebound each time,
    ''' even before the download handler runs.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        strDepNo = LG_GetParaStr(100)

        ' Six captions, one for each getData column in the same order; each is followed by a
        ' bracketed value that is passed as-is to the list view.
        strCaption = "码位序号[1000/2],位数[1000/2],起始位[1400/2],代表意义[1800/2],说明[6000/2],是否自动编号[13000/2]"
        Ctllistview1.CaptionString = strCaption
        Dim dt As DataTable = getData()
        Ctllistview1.SetData(dt, False)
        Ctllistview1.DoNewUpdate = 768

    End Sub

    Private Sub btnDownLoad_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDownLoad.ServerClick

        ' Clearing drops any output already buffered, and turning buffering off sends each Write
        ' straight to the client, so the file holds only the lines below.
        Response.Clear()
        Response.Buffer = False
        Response.ContentType = "application/octet-stream"
        ' The file name is the server time as yyMMddhhmmss, where hh is the 12-hour clock; for
        ' example, 20 Oct 2016 15:04:05 gives 161020030405.txt.
        Response.AppendHeader("content-disposition", "attachment;filename=" + Format(Now(), "yyMMddhhmmss") + ".txt;")

        Dim i = 0
        ' Both bounds are inclusive: i runs from 0 through 100, giving 101 lines.
        For i = 0 To 100 Step 1
            Dim strTime As String = ""

            strTime = "5@81533074@000010@82D8BT015ZZBT6AH"
            ' The length of the decimal text minus one picks the padding, so the counter is always
            ' four digits: 7 becomes 0007, 42 becomes 0042 and 100 becomes 0100. Since i never
            ' reaches four digits, no other case is needed.
            Select Case Len(i.ToString) - 1
                Case 0
                    strTime = strTime + "000" + i.ToString + "null"
                Case 1
                    strTime = strTime + "00" + i.ToString + "null"
                Case 2
                    strTime = strTime + "0" + i.ToString + "null"
            End Select
            ' Every line ends with the same fixed tail and a CRLF; for example, counter 42 gives
            ' ...0042null@@20161020@京@200.
            strTime = strTime + "@@20161020@京@200" + vbCrLf
            ''将barcode的内容输出到文件流，然后在另一端以指定的文件名将文件下载下来。同时可以设置文件类型
            Response.Write(strTime)

        Next

        ''下载文件

        Response.Flush()
        ' End stops the request here, so no page markup follows the lines in the download. ASP.NET
        ' does this by raising ThreadAbortException, so nothing placed after this call runs.
        Response.[End]()

    End Sub

    ''' <summary>
    ''' Builds the layout table in code: six string columns and thirteen rows, one for each code
    ''' position.
    ''' </summary>
    Function getData() As DataTable
        Dim dt As DataTable = New DataTable

        dt.Columns.Add("码位序号", System.Type.GetType("System.String"))
        dt.Columns.Add("位数", System.Type.GetType("System.String"))
        dt.Columns.Add("起始位", System.Type.GetType("System.String"))
        dt.Columns.Add("代表意义", System.Type.GetType("System.String"))
        dt.Columns.Add("说明", System.Type.GetType("System.String"))
        dt.Columns.Add("是否自动编号", System.Type.GetType("System.String"))
        ' Start positions chain together: each one equals the previous start plus its length.
        ' Position 3 starts at 3 with 3 digits, so position 4 starts at 6; position 13 starts at
        ' 18 with 3 digits, so the full code is 20 characters.
        For i As Integer = 1 To 13
            Dim dtr As DataRow = dt.NewRow
            ' The row is added before its fields are set; the assignments below still reach the
            ' table because dtr is the same row object that was added.
            dt.Rows.Add(dtr)
            Select Case i
                Case 1

                    dtr("码位序号") = "1"
                    dtr("位数") = "1"
                    dtr("起始位") = "1"
                    dtr("代表意义") = "产品大类"
                    dtr("说明") = ""
                    dtr("是否自动编号") = "1"
                Case 2

                    dtr("码位序号") = "2"
                    dtr("位数") = "1"
                    dtr("起始位") = "2"
                    dtr("代表意义") = "大类中的产品小类"
                    dtr("说明") = ""
                    dtr("是否自动编号") = "1"
                Case 3

                    dtr("码位序号") = "3"
                    dtr("位数") = "3"
                    dtr("起始位") = "3"
                    dtr("代表意义") = "产品主型号"
                    dtr("说明") = ""
                    dtr("是否自动编号") = "1"
                Case 4

                    dtr("码位序号") = "4"
                    dtr("位数") = "1"
                    dtr("起始位") = "6"
                    dtr("代表意义") = "产品版本号"
                    dtr("说明") = ""
                    dtr("是否自动编号") = "1"
                Case 5

                    dtr("码位序号") = "5"
                    dtr("位数") = "1"
                    dtr("起始位") = "7"
                    dtr("代表意义") = "产品用途"
                    dtr("说明") = ""
                    dtr("是否自动编号") = "打印时选择"
                Case 6

                    dtr("码位序号") = "6"
                    dtr("位数") = "2"
                    dtr("起始位") = "8"
                    dtr("代表意义") = "流通特征"
                    dtr("说明") = "目前仅存入颜色（2位，每位按0-9，A-Z循环，但不含O,I）"
                    dtr("是否自动编号") = "1"
                Case 7

                    dtr("码位序号") = "7"
                    dtr("位数") = "2"
                    dtr("起始位") = "10"
                    dtr("代表意义") = "生产特征"
                    dtr("说明") = "成品为00"
                    dtr("是否自动编号") = "打印时选择"
                Case 8

                    dtr("码位序号") = "8"
                    dtr("位数") = "2"
                    dtr("起始位") = "12"
                    dtr("代表意义") = "线体特征"
                    dtr("说明") = "工厂+生产线（2位，每位按0-9，A-Z循环，但不含O,I）"
                    dtr("是否自动编号") = "打印时选择"
                Case 9

                    dtr("码位序号") = "9"
                    dtr("位数") = "1"
                    dtr("起始位") = "14"
                    dtr("代表意义") = "生产日期-年"
                    dtr("说明") = "生产日期-年（1位，2010年为0，每位按0-9，A-Z循环，但不含O,I）"
                    dtr("是否自动编号") = "打印时选择日期后分拆年份"
                Case 10

                    dtr("码位序号") = "10"
                    dtr("位数") = "1"
                    dtr("起始位") = "15"
                    dtr("代表意义") = "生产日期-月"
                    dtr("说明") = "生产日期-月（1位，每位按0-9，A-C循环）"
                    dtr("是否自动编号") = "打印时选择日期后分拆月份"
                Case 11

                    dtr("码位序号") = "11"
                    dtr("位数") = "1"
                    dtr("起始位") = "16"
                    dtr("代表意义") = "生产日期-日"
                    dtr("说明") = "生产日期-日（1位，每位按1-9，A-Z循环，但不含O,I）"
                    dtr("是否自动编号") = "打印时选择日期后分拆日"
                Case 12

                    dtr("码位序号") = "12"
                    dtr("位数") = "1"
                    dtr("起始位") = "17"
                    dtr("代表意义") = "顺序号-类型"
                    dtr("说明") = "产品等级及产品返修类型"
                    dtr("是否自动编号") = "打印时选择此类型后确定，正常产品无此位,选择项为0."
                Case 13

                    dtr("码位序号") = "13"
                    dtr("位数") = "3"
                    dtr("起始位") = "18"
                    dtr("代表意义") = "顺序号-流水码"
                    dtr("说明") = "根据前一位选择结果确定流水号"
                    dtr("是否自动编号") = "上面选择类型为0，前一位无，将前一位加本位开始的3位一起的4位流水码；否则为前一位内容+从本位开始的3位流水码（按型号+生产日期单独流水）。"
            End Select
        Next

        Return dt
    End Function
End Class
