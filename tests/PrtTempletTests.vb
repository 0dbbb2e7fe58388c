' Tests the print template code through its HTTP handlers and its export methods. Handler tests
' wrap TestRequest in an HttpContext; it is a minimal HttpWorkerRequest that feeds a query string
' and a posted XML body and captures the response bytes, and the tests parse the XML answer.
' Export tests load conTemplet, fill it with conData, and read the Word, PDF or Excel output back
' with NPOI or PdfPig. The last two tests call the running site through SiteSession instead of the
' handlers in process.
Imports System.Web
Imports Xunit

' Print templates (024): TempletSave / TempletLoad handlers against SysPrtFile, and a Word document built through ExpWord.
Public Class PrtTempletTests
    ''' <summary>
    ''' A template with one field and one grid of two columns captioned Item and Qty; the load test
    ''' reads back the InnerName T-024.
    ''' </summary>
    Private Const conTemplet As String = "<XMLPrint><Templet>" &
        "<TempletInfo InnerName=""T-024"" Version=""1"" Orient=""1"" PaperLen=""2970"" PaperWid=""2100"" MarginRect=""100,100,100,100"" StdFont=""Arial,100,0,400,0,0,0,0""/>" &
        "<FDApps StdCnt=""1""><Field0 StdFont=""Arial,100,0,400,0,0,0,0"" StdRect=""200,200,800,60"" FD=""1,1,0,0,0,0,0,0,0,0"" AttFD=""0,1,0""/></FDApps>" &
        "<Grids StdCnt=""1""><Grid0 IsPrintHeader=""1"" IsSame=""0"" HeaderFont=""Arial,100,0,700,0,0,0,0"" DataFont=""Arial,90,0,400,0,0,0,0"" GD=""0,200,400,0,2,0,60,0,0,0,0,1,1,0"">" &
        "<Columns StdCnt=""2""><Column0 PrintCaption=""Item"" COL=""1,0,0,0,400,0,0,0,0""/><Column1 PrintCaption=""Qty"" COL=""1,2,0,1,200,0,0,0,0""/></Columns></Grid0></Grids>" &
        "</Templet></XMLPrint>"
    ''' <summary>
    ''' The data holds one field value and two grid rows. Each StdVal separates its values with |!|,
    ''' so "Pallet|!|12" fills Item with Pallet and Qty with 12. ACME Trading is the field text the
    ''' exports must show.
    ''' </summary>
    Private Const conData As String = "<XMLPrint><RealDatas><DTApps StdCnt=""1""><DataApp0 StdVal=""Consignee|!|ACME Trading""/></DTApps>" &
        "<DTGrds StdCnt=""1""><DataGrd0><DTCols StdCnt=""2""/><DTRows StdCnt=""2""><DataRow0 StdVal=""Pallet|!|12""/><DataRow1 StdVal=""Carton|!|30""/></DTRows></DataGrd0></DTGrds></RealDatas></XMLPrint>"

    ' A request as IIS hands it to a handler: query string, posted body, response collected.
    Private Class TestRequest
        Inherits HttpWorkerRequest
        Private ReadOnly m_strPage, m_strQuery As String
        Private ReadOnly m_bBody As Byte()
        ''' <summary>
        ''' Collects every byte the handler writes, for Output to decode.
        ''' </summary>
        Private ReadOnly m_oOut As New IO.MemoryStream
        Public Sub New(strPage As String, strQuery As String, strBody As String)
            ' The body is encoded as UTF-8; an empty string gives an empty array and so a
            ' Content-Length of 0.
            m_strPage = strPage : m_strQuery = strQuery : m_bBody = Text.Encoding.UTF8.GetBytes(strBody)
        End Sub
        Public ReadOnly Property Output As String
            Get
                Return Text.Encoding.UTF8.GetString(m_oOut.ToArray())
            End Get
        End Property
        Public Overrides Function GetUriPath() As String
            Return "/" & m_strPage
        End Function
        Public Overrides Function GetQueryString() As String
            Return m_strQuery
        End Function
        Public Overrides Function GetRawUrl() As String
            ' With an empty query the raw URL still ends in "?".
            Return "/" & m_strPage & "?" & m_strQuery
        End Function
        Public Overrides Function GetHttpVerbName() As String
            ' Every request is a POST, so the handler gets the body as its input.
            Return "POST"
        End Function
        Public Overrides Function GetHttpVersion() As String
            Return "HTTP/1.1"
        End Function
        Public Overrides Function GetRemoteAddress() As String
            Return "127.0.0.1"
        End Function
        Public Overrides Function GetRemotePort() As Integer
            Return 0
        End Function
        Public Overrides Function GetLocalAddress() As String
            Return "127.0.0.1"
        End Function
        Public Overrides Function GetLocalPort() As Integer
            Return 80
        End Function
        Public Overrides Function GetPreloadedEntityBody() As Byte()
            Return m_bBody
        End Function
        Public Overrides Function IsEntireEntityBodyIsPreloaded() As Boolean
            ' Declaring the whole body preloaded means ASP.NET takes it from
            ' GetPreloadedEntityBody.
            Return True
        End Function
        Public Overrides Function GetKnownRequestHeader(index As Integer) As String
            ' Only Content-Length and Content-Type are answered; any other known header returns
            ' Nothing, as if absent.
            Return If(index = HeaderContentLength, m_bBody.Length.ToString, If(index = HeaderContentType, "text/xml", Nothing))
        End Function
        Public Overrides Sub SendResponseFromMemory(data() As Byte, length As Integer)
            m_oOut.Write(data, 0, length)
        End Sub
        ''' <summary>
        ''' Status, headers and file responses are dropped, since the tests read only the body.
        ''' </summary>
        Public Overrides Sub SendStatus(statusCode As Integer, statusDescription As String)
        End Sub
        Public Overrides Sub SendKnownResponseHeader(index As Integer, value As String)
        End Sub
        Public Overrides Sub SendUnknownResponseHeader(name As String, value As String)
        End Sub
        Public Overrides Sub SendResponseFromFile(filename As String, offset As Long, length As Long)
        End Sub
        Public Overrides Sub SendResponseFromFile(handle As IntPtr, offset As Long, length As Long)
        End Sub
        Public Overrides Sub FlushResponse(finalFlush As Boolean)
        End Sub
        Public Overrides Sub EndOfRequest()
        End Sub
    End Class

    Private Function Run(oHandler As IHttpHandler, strPage As String, strQuery As String, strBody As String) As String
        Dim oRequest As New TestRequest(strPage, strQuery, strBody)
        Dim oContext As New HttpContext(oRequest)
        oHandler.ProcessRequest(oContext)
        ' Flush pushes buffered output through SendResponseFromMemory; without it Output could
        ' still be empty.
        oContext.Response.Flush()
        Return oRequest.Output
    End Function

    <Fact>
    Public Sub TempletSavedByTempletSaveLoadsBackThroughTempletLoad()
        Dim oRet As New Xml.XmlDocument
        ' The ID -1 and the template XML as body go to TempletSave. SysRet and SysErrMSG are
        ' joined so that success reads "1", while a failure shows the message in the assertion.
        oRet.LoadXml(Run(New SysPrtTemplet.TempletSave, "TempletSave.ashx", "SysPrtFileID=-1&TempletIdx=3&OrderIdx=0&FileName=T024.xml&InnerName=T-024&CurrUserNo=U1&CurrPwd=&CurrDepNo=D1", conTemplet))
        Assert.Equal("1", oRet.DocumentElement.GetAttribute("SysRet") & oRet.DocumentElement.GetAttribute("SysErrMSG"))
        Dim lID As Integer = CInt(oRet.DocumentElement.GetAttribute("SysPrtFileID"))
        Assert.True(lID > 0)

        Dim oLoad As New Xml.XmlDocument
        ' Loads by the ID TempletSave returned, with an empty body; the grid caption checked below
        ' shows nested nodes survive the round trip.
        oLoad.LoadXml(Run(New SysPrtTemplet.TempletLoad, "TempletLoad.ashx", "SysPrtFileID=" & lID & "&CurrUserNo=U1&CurrPwd=&CurrDepNo=D1", ""))
        Assert.Equal("T-024", oLoad.SelectSingleNode("XMLPrint/Templet/TempletInfo").Attributes("InnerName").Value)
        Assert.Equal("Qty", oLoad.SelectSingleNode("XMLPrint/Templet/Grids/Grid0/Columns/Column1").Attributes("PrintCaption").Value)
    End Sub

    <Fact>
    Public Sub WordDocumentFromTempletHasFieldAndGrid()
        Dim oTemplet As New SysPrtTemplet.CBaseTemplet
        Assert.True(oTemplet.SetService(TestDB.Service()))
        Assert.True(oTemplet.MakeLoadTemplet(conTemplet))
        Dim oMemory As New IO.MemoryStream
        ' MakeLoadTemplet must run first; MakeToWord then writes the filled template into oMemory.
        Assert.True(oTemplet.MakeToWord(oMemory, conData))

        Dim oDoc As New NPOI.XWPF.UserModel.XWPFDocument(New IO.MemoryStream(oMemory.ToArray()))
        ' The field is rendered as a table whose whole text is ACME Trading.
        Assert.Contains(oDoc.Tables, Function(t) t.Text.Trim() = "ACME Trading")
        ' The grid is the table with three rows: the caption row and the two data rows.
        Dim oGrid = oDoc.Tables.First(Function(t) t.NumberOfRows = 3)
        Assert.Equal({"Item", "Qty"}, oGrid.GetRow(0).GetTableCells().Select(Function(c) c.GetText()))
        Assert.Equal({"Carton", "30"}, oGrid.GetRow(2).GetTableCells().Select(Function(c) c.GetText()))
    End Sub

    <Fact>
    Public Sub PdfFromTempletReportsSuccess()
        Dim oTemplet As New SysPrtTemplet.CBaseTemplet
        Assert.True(oTemplet.SetService(TestDB.Service()))
        Assert.True(oTemplet.MakeLoadTemplet(conTemplet))
        Dim oPDF As New Fennoza.AWSysPDF.ExportPDF(Nothing, iTextSharp.text.PageSize.A4)
        ' MakeToPDF draws into oPDF, and ExportStream then serialises the page for PdfPig.
        Assert.True(oTemplet.MakeToPDF(oPDF, conData))
        Using oDoc = UglyToad.PdfPig.PdfDocument.Open(oPDF.ExportStream().ToArray())
            Assert.Contains("ACME Trading", oDoc.GetPage(1).Text)
        End Using
    End Sub

    <Fact>
    Public Sub ExcelFromTempletReportsSuccess()
        Dim oTemplet As New SysPrtTemplet.CBaseTemplet
        Assert.True(oTemplet.SetService(TestDB.Service()))
        Assert.True(oTemplet.MakeLoadTemplet(conTemplet))
        Dim strFile As String = IO.Path.GetTempFileName()
        Dim oWB As New NPOI.HSSF.UserModel.HSSFWorkbook
        ' The Excel template is a single cell holding the field marker, and MakeToExcel must
        ' replace it with ACME Trading in the output stream.
        oWB.CreateSheet().CreateRow(0).CreateCell(0).SetCellValue("<@appfield(1)@>")
        Using oFile As New IO.FileStream(strFile, IO.FileMode.Create)
            oWB.Write(oFile)
        End Using
        Dim oOut As New IO.MemoryStream
        Assert.True(oTemplet.MakeToExcel(oOut, strFile, conData))
        Assert.Equal("ACME Trading", New NPOI.HSSF.UserModel.HSSFWorkbook(New IO.MemoryStream(oOut.ToArray())).GetSheetAt(0).GetRow(0).GetCell(0).StringCellValue)
        ' The delete is not in a Finally, so a failed assert leaves the temp file behind.
        IO.File.Delete(strFile)
    End Sub

    <Fact>
    Public Sub CopyOfASavedTempletIsSavedWithItsData()
        Dim oFile As New SysPrtTemplet.SysPrtFile
        Assert.True(oFile.SetService(TestDB.Service()))
        oFile.TempletIdx = 3
        oFile.InnerName = "C-1"
        oFile.TempletData = conTemplet
        Assert.True(oFile.SaveToDB())
        Dim lID As Integer = oFile.SysPrtFileID
        ' After CopyFromDB, the next SaveToDB must insert a new row with a different ID that holds
        ' the same TempletData.
        Assert.True(oFile.CopyFromDB())
        Assert.True(oFile.SaveToDB())
        Assert.NotEqual(lID, oFile.SysPrtFileID)
        Dim oCopy As New SysPrtTemplet.SysPrtFile
        Assert.True(oCopy.LoadFromDB(oFile.SysPrtFileID))
        Assert.Equal(conTemplet, oCopy.TempletData)
    End Sub

    <Fact>
    Public Sub MessageReadTimeIsKeptByTheUpdate()
        Dim oSend As New SysPrtTemplet.SysPrtSend
        Assert.True(oSend.SetService(TestDB.Service()))
        oSend.JIDFrom = "U1"
        oSend.JIDTo = "U2"
        oSend.SendData = "<Msg>T-024</Msg>"
        Assert.True(oSend.SaveToDB())
        oSend.ReadFlag = 1
        ' Setting ReadFlag and ReadDate on a saved message makes the second save an update, and
        ' the reload must return this exact time.
        oSend.ReadDate = #3/4/2026 3:16:17 PM#
        Assert.True(oSend.SaveToDB())
        Dim oLoad As New SysPrtTemplet.SysPrtSend
        Assert.True(oLoad.LoadFromDB(oSend.SysPrtSendID))
        Assert.Equal(#3/4/2026 3:16:17 PM#, oLoad.ReadDate)
    End Sub

    <Fact>
    Public Sub TempletListShowsTheDepartmentOfTheTemplet()
        ' Ticks give a department number unlikely to exist yet.
        Dim strDep As String = "PD" & Now.Ticks
        Assert.True(TestDB.Service().DB_ExecUpdateSQL("Insert Into MTDepartment (DepartmentNo,DepartmentNameC) Values ('" & strDep & "','Print Room')"))
        Dim oRet As New Xml.XmlDocument
        oRet.LoadXml(Run(New SysPrtTemplet.TempletSave, "TempletSave.ashx", "SysPrtFileID=-1&TempletIdx=3&OrderIdx=0&FileName=D.xml&InnerName=D-1&CurrUserNo=U1&CurrPwd=&CurrDepNo=" & strDep, conTemplet))
        Dim strID As String = oRet.DocumentElement.GetAttribute("SysPrtFileID")
        Dim oList As New Xml.XmlDocument
        ' Lists the index-3 templates for that department. The new file's element is found by its
        ' SysPrtFileID, and its DEP attribute must carry the department's name, not its number.
        oList.LoadXml(Run(New SysPrtTemplet.TempletList, "TempletList.ashx", "TempletIdx=3&PrvOhterDep=0&CurrUserNo=U1&CurrPwd=&CurrDepNo=" & strDep, ""))
        Assert.Equal("Print Room", CType(oList.SelectSingleNode("SysPrtFile/*[@SysPrtFileID='" & strID & "']"), Xml.XmlElement).GetAttribute("DEP"))
    End Sub

    ' Through the running site (WEB_URL), where Response.End aborts the request.
    <Fact>
    Public Sub PrtMsgSaveAnswersOnce()
        Dim oRet As New Xml.XmlDocument     ' a second answer would be a second root element
        ' Send posts the message body to PrtMsgSave.ashx. LoadXml throws on a document with two
        ' root elements, so the parse itself checks the answer.
        oRet.LoadXml(New SiteSession().Send("PrtMsgSave.ashx?JIDFrom=U1&JIDTo=U2&CurrUserNo=U1&CurrPwd=&CurrDepNo=D1", "<Msg>T-024</Msg>"))
        Assert.Equal("1", oRet.DocumentElement.GetAttribute("SysRet"))
    End Sub

    <Fact>
    Public Sub SysMyRecordAnswersTheRowsOnly()
        ' The SQL text is escaped into the query string along with URLEnCode=100.
        Dim strRet As String = New SiteSession().Send("SysMyRecord.ashx?URLEnCode=100&SQLString=" & Uri.EscapeDataString("Select SysPrtFileID,InnerName From SysPrtFile Where SysPrtFileID=0"))
        Assert.DoesNotContain("Error:", strRet)
        Dim oRet As New Xml.XmlDocument
        ' Parsing as XML checks that the answer is a well-formed XML document and nothing more.
        oRet.LoadXml(strRet)
    End Sub
End Class
