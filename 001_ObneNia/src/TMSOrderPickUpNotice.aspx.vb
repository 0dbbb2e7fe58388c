''' <summary>
''' Builds a pick-up notice PDF for one truck car bill and streams it back in the response.
''' Page_Load reads the OrderBillID, TrkCarBillID and SendMail request values and queries every
''' order bill linked to the car bill with inner type 182. For each returned row it loads print
''' template 2327. On the first row it creates the shared ExportPDF, on later rows it adds a page,
''' and it then draws the row's fields through MakeSouce. The row last drawn is kept in the rows
''' field, so the GridNewPage handler can redraw the same fields when the PDF starts a new page.
''' When SendMail is 1, the PDF bytes built so far are written to a timestamped file, which is then
''' deleted. The response is ended whether or not a PDF was produced.
''' </summary>
Public Class TMSOrderPickUpNotice
    Inherits WelraVio.SysPageBase

    Protected WithEvents form1 As System.Web.UI.HtmlControls.HtmlForm

    Public WithEvents oPDF As Fennoza.AWSysPDF.ExportPDF

    '-----------------------------------------------------------------------------------------------------------------------------------------
    Dim rows As DataRow
    ''' <summary>
    ''' Parsed from the OrderBillID request value through SB_MyVal; the query and the print filter
    ''' take order IDs from the result rows instead.
    ''' </summary>
    Dim lMyOrderBillID As Integer = 0
    ''' <summary>
    ''' Car bill being printed. It is concatenated straight into the query and the print filter, so
    ''' it has to be the numeric result of SB_MyVal.
    ''' </summary>
    Dim lTrkCarBillID As Integer = 0
    ''' <summary>
    ''' Only the value 1 makes each row also write the PDF bytes to a file; any other value just
    ''' streams the PDF.
    ''' </summary>
    Dim lSendMail As Integer = 0
    '-----------------------------------------------------------------------------------------------------------------------------------------
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Re-read on every request, postbacks included, because the export at the end of this
        ' method runs outside the IsPostBack check.
        lMyOrderBillID = G_objService.SB_MyVal(Request("OrderBillID"))
        lTrkCarBillID = G_objService.SB_MyVal(Request("TrkCarBillID"))
        lSendMail = G_objService.SB_MyVal(Request("SendMail"))
        ' On a postback nothing is queried, so oPDF stays Nothing and the page only ends the
        ' response.
        If Not Page.IsPostBack Then
            Dim strSql As String = ""
            Dim oTable As DataTable = Nothing
            strSql = ""
            strSql = strSql & vbCrLf & "Select"
            strSql = strSql & vbCrLf & vbTab & "CustomerNo.ObjectNameC As ObjCustomerNo"
            strSql = strSql & vbCrLf & vbTab & ",TruckCarrierNo.ObjectNameC As ObjTruckCarrierNo"
            strSql = strSql & vbCrLf & vbTab & ",SvcOrderShipper.Shipper"
            strSql = strSql & vbCrLf & vbTab & ",SvcOrderShipper.ShipperTel"
            strSql = strSql & vbCrLf & vbTab & ",SvcOrderShipper.Consignee"
            strSql = strSql & vbCrLf & vbTab & ",SvcOrderShipper.ActConsigneeNo"
            strSql = strSql & vbCrLf & vbTab & ",SvcOrderShipper.ConsigneeTel"
            strSql = strSql & vbCrLf & vbTab & ",SvcOrderBill.OrderBillID"
            strSql = strSql & vbCrLf & vbTab & ",TrkCarBill.CarBillFlowNo"
            strSql = strSql & vbCrLf & "From"
            ' Yields one row per order bill on this car bill. The joins run through TrkTransBill,
            ' the order's shipper and customer records, and MTObject twice to get display names
            ' for the customer and the truck carrier.
            strSql = strSql & vbCrLf & vbTab & "TrkCarBill Inner Join TrkTransBill On TrkCarBill.TrkCarBillID = TrkTransBill.TrkCarBillID "
            strSql = strSql & vbCrLf & vbTab & "Inner Join SvcOrderBill On TrkTransBill.OrderBillID = SvcOrderBill.OrderBillID "
            strSql = strSql & vbCrLf & vbTab & "Inner Join SvcOrderShipper On SvcOrderBill.OrderShipperID = SvcOrderShipper.OrderShipperID"
            strSql = strSql & vbCrLf & vbTab & "Inner Join SvcOrderCustomer On SvcOrderBill.OrderCustomerID = SvcOrderCustomer.OrderCustomerID"
            strSql = strSql & vbCrLf & vbTab & "Inner Join MTObject As CustomerNo On SvcOrderCustomer.CustomerNo = CustomerNo.ObjectNo"
            strSql = strSql & vbCrLf & vbTab & "Inner Join MTObject As TruckCarrierNo On TrkCarBill.TruckCarrierNo = TruckCarrierNo.ObjectNo"
            strSql = strSql & vbCrLf & "Where "
            ' Only order bills whose OBLInnerType is 182 are included; when no row matches, no PDF
            ' is created.
            strSql = strSql & vbCrLf & vbTab & "SvcOrderBill.OBLInnerType=182 And TrkCarBill.TrkCarBillID = " & lTrkCarBillID
            oTable = G_objService.DB_ExecSelectSQLTable(strSql, False)
            If oTable IsNot Nothing Then
                If oTable.Rows.Count > 0 Then
                    For i As Integer = 0 To oTable.Rows.Count - 1
                        Dim row As DataRow = Nothing
                        row = oTable.Rows(i)
                        ' Stored in the page field so that oPDF_GridNewPage redraws this same row
                        ' if the export starts a new page while the row is being filled.
                        rows = row

                        '----打印数据----------------------------------------------
                        Dim strPrintSQL As String = ""
                        ' Fresh template, print and templet objects are created for each row, each
                        ' wired to the same G_objService.
                        Dim objPrtFile As New SysPrtTemplet.SysPrtFile
                        objPrtFile.SetService(G_objService)
                        Dim objPrint As New ZalraTia.SysPrintXML
                        objPrint.SetService(G_objService)
                        Dim obj As New SysPrtTemplet.CBaseTemplet
                        obj.SetService(G_objService)

                        '托书打印新版
                        objPrtFile.LoadFromDB(2327)
                        ' Narrows the print data to this car bill and the current row's order
                        ' bill; for example, car bill 7 and order 15 give " And
                        ' TrkCarBill.TrkCarBillID=7 And SvcOrderBill.OrderBillID= 15".
                        strPrintSQL = " And TrkCarBill.TrkCarBillID=" & lTrkCarBillID & " And SvcOrderBill.OrderBillID= " & oTable.Rows(i).Item("OrderBillID")
                        '---------------查询SQL--------------------
                        Dim strXML As String = ""
                        ' GetXMLPrint receives the car bill ID together with the filter built
                        ' above.
                        strXML = objPrint.GetXMLPrint(510, 510, lTrkCarBillID, strPrintSQL, 0, "")
                        ' Drawing and the file step both sit inside this check, so if
                        ' MakeLoadTemplet returns False the row adds nothing to the PDF.
                        If obj.MakeLoadTemplet(objPrtFile.TempletData) Then
                            '调用加载模板
                            If obj.MakeLoadTemplet(objPrtFile.TempletData) Then
                                ' The first drawn row creates the ExportPDF with the template's
                                ' paper size, size 9 and the STSong-Light CJK font with
                                ' UniGB-UCS2-H encoding. Each later row appends a page of the same
                                ' paper size, so every drawn row starts its own page.
                                If oPDF Is Nothing Then
                                    oPDF = New Fennoza.AWSysPDF.ExportPDF(Me, obj.MakePaperSize, 9, "STSong-Light,Bold", "UniGB-UCS2-H")
                                Else
                                    '调用加页面
                                    oPDF.AddPage(obj.MakePaperSize)
                                End If
                                ' Writes this row's fields onto the page that was just created or
                                ' added.
                                Call MakeSouce(rows)
                            End If
                            ' The export happens inside the row loop, so with SendMail set the
                            ' bytes hold every page drawn up to the current row.
                            If lSendMail = 1 Then
                                Dim strAddName As String = ""
                                Dim strtime As Date = Now
                                ' The name is the timestamp in yyyyMMddss form followed by
                                ' Int(8999 * Rnd()) + 1000, a number from 1000 to 9998. The sum is
                                ' computed before concatenation; for example, a draw of 0.5 gives
                                ' Int(4499.5) + 1000 = 5499.
                                strAddName = strtime.ToString("yyyyMMddss") & Int((8999) * Rnd()) + 1000

                                '----创建文件-----------------------------------------------------------------------
                                Dim outByte() As Byte = Nothing
                                ' ToArray copies the whole PDF stream built so far into a new byte
                                ' array.
                                outByte = oPDF.ExportStream.ToArray
                                Dim strFullPath = "E:\ExampleCo\TMS\文件下载\" + strAddName + ".pdf"
                                Dim ooFile As IO.FileStream
                                Try
                                    ' OpenWrite creates the file or writes over an existing one
                                    ' from offset zero. The file is deleted right after writing,
                                    ' and any exception here is swallowed so the loop continues.
                                    ooFile = IO.File.OpenWrite(strFullPath)
                                    ooFile.Write(outByte, 0, outByte.Length)
                                    ooFile.Flush()
                                    ooFile.Dispose()
                                    ooFile.Close()
                                    ooFile = Nothing
                                    Kill(strFullPath)
                                Catch ex As Exception

                                End Try

                            End If
                        End If
                    Next
                End If
            End If
        End If

        ' The PDF is sent only when at least one row was drawn. Response.End then stops page
        ' processing in every case, so no page markup follows.
        If oPDF IsNot Nothing Then
            oPDF.ExportResponse()
        End If
        Response.End()
    End Sub
    ''' <summary>
    ''' Raised by ExportPDF when it begins a new page. It redraws the stored row's fields so
    ''' continuation pages carry them too, and it is skipped while no row has been stored yet.
    ''' </summary>
    Private Sub oPDF_GridNewPage(ByVal lPage As Integer) Handles oPDF.GridNewPage
        '调用序列可能不定
        If rows IsNot Nothing Then
            MakeSouce(rows)
        End If
    End Sub

    '生成数据来源
    Private Sub MakeSouce(ByVal row As DataRow)
        '调用加TEMPLET标记/数据
        oPDF.AddText(42, 42, Format(Now, "yyyy年MM月dd日 HH:mm:ss"), 0, 15, "", 0)
        ' Every value passes through SB_MyTrim before drawing. The row's column names must match
        ' the aliases selected in Page_Load, such as CarBillFlowNo and ObjTruckCarrierNo. The
        ' printed time is taken at draw time, so a page redrawn later can show a later second.
        oPDF.AddText(145, 42, G_objService.SB_MyTrim(row.Item("CarBillFlowNo")), 0, 15, "", 0)
        ' The carrier label here and the phone number two lines below are fixed text, not taken
        ' from the row.
        oPDF.AddText(40, 52, G_objService.SB_MyTrim("示例承运商"), 0, 10, "", 0)
        oPDF.AddText(130, 52, G_objService.SB_MyTrim(row.Item("ObjTruckCarrierNo")), 0, 10, "", 0)
        ' Shipper and consignee names go through AddMultiText with box dimensions and an extra
        ' trailing argument, unlike the single-line AddText fields around them.
        oPDF.AddMultiText(40, 60, 60, 50, G_objService.SB_MyTrim(row.Item("Shipper")), 0, 9, "", 0, 400)
        oPDF.AddText(40, 72, G_objService.SB_MyTrim("000-12345678"), 0, 10, "", 0)
        oPDF.AddMultiText(130, 60, 68, 50, G_objService.SB_MyTrim(row.Item("Consignee")), 0, 9, "", 0, 400)
        oPDF.AddText(130, 72, G_objService.SB_MyTrim(row.Item("ActConsigneeNo")), 0, 10, "", 0)
        oPDF.AddText(130, 82, G_objService.SB_MyTrim(row.Item("ConsigneeTel")), 0, 10, "", 0)
        '‘0’文字的Tag；15文字的字体号
        '加图片
        Dim objBn1 As New System.IO.FileStream("C:\AWService\RptFile\Picture\SGL模板抬头.jpg", IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
        ' The header image is opened read-only with shared read access and disposed as soon as
        ' AddPicture returns.
        oPDF.AddPicture(0, 5, 1, objBn1)
        objBn1.Dispose()
    End Sub

    ''' <summary>
    ''' Sends an HTML mail through System.Web.Mail, using CDO fields for authenticated SMTP over SSL
    ''' on port 465, and attaches the download-folder PDF named by strTime. Returns True on success;
    ''' on any failure it writes an alert script and falls through to the default False.
    ''' </summary>
    Public Function SendMailByWebMailNew(ByVal Subject As String, ByVal HtmlBody As String, ByVal SendFrom As String, ByVal PassWord As String, ByVal SendTo As String, strTime As String) As Boolean
        Dim mail As New System.Web.Mail.MailMessage
        Try
            mail.To = SendTo
            mail.From = SendFrom
            mail.Subject = Subject
            mail.BodyFormat = Web.Mail.MailFormat.Html
            mail.Body = HtmlBody
            mail.Fields.Add("http://schemas.microsoft.com/cdo/configuration/smtpauthenticate", "1")
            mail.Fields.Add("http://schemas.microsoft.com/cdo/configuration/sendusername", SendFrom)                                           ' 登录用户名  
            mail.Fields.Add("http://schemas.microsoft.com/cdo/configuration/sendpassword", PassWord)                                           '登录密码  
            mail.Fields.Add("http://schemas.microsoft.com/cdo/configuration/smtpserverport", 465)
            ' The two-argument If falls back to the built-in host only when the SmtpHost setting
            ' is Nothing; an empty setting is used as it stands.
            mail.Fields.Add("http://schemas.microsoft.com/cdo/configuration/smtpserver", If(System.Configuration.ConfigurationManager.AppSettings("SmtpHost"), "smtp.ee-post.com"))                                   '邮件服务器  
            mail.Fields.Add("http://schemas.microsoft.com/cdo/configuration/smtpusessl", "true")     '若使用SSL发送邮件，必须设置为true  
            Dim ma As Web.Mail.MailAttachment

            ' The attachment path is rebuilt from strTime, so strTime must equal the name part of
            ' a PDF present in that folder when the mail is sent.
            ma = New System.Web.Mail.MailAttachment("E:\ExampleCo\TMS\文件下载\" & strTime & ".pdf")
            mail.Attachments.Add(ma)    '附件 
            System.Web.Mail.SmtpMail.Send(mail)
            Return True
        Catch ex As Exception
            Console.WriteLine(ex.ToString())
            ' Reports the failure to the browser with an alert and closes the window.
            Me.Response.Write("<script>alert('发送邮件失败！" + ex.Message + "');window.close();</script>")
        End Try
    End Function

End Class
