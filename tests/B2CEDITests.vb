Imports Xunit

' 032 B2CEDI: one B2C order posted to the courier host (DB.Config B2CExpressURL, a listener here) and its answer read back.
Public Class B2CEDITests
    <Fact>
    Public Sub PostsB2COrderAndStoresReturnedConnote()
        Dim o = TestDB.Service()
        Dim strTrace As String = "T" & Guid.NewGuid.ToString("N").Substring(0, 10)
        Dim lID = o.DB_GetInsertID("Insert Into B2CExpress (B2CTraceCode,B2CStatus,B2CToPsn,B2CToAddr,B2CToMobile) Values ('" & strTrace & "',5,'Zhang San','1 Road','13800000000')")

        ' The courier stand-in: reads the posted form and answers as the courier does (JSON status and connote).
        Dim oListener As New Net.HttpListener
        oListener.Prefixes.Add("http://127.0.0.1:18087/")
        oListener.Start()
        Dim strPosted As String = ""
        Dim oServe = Task.Run(Sub()
                                  Dim ctx = oListener.GetContext()
                                  strPosted = New IO.StreamReader(ctx.Request.InputStream).ReadToEnd()
                                  Dim buf = Text.Encoding.UTF8.GetBytes("{""status"":1,""connote"":""CN" & strTrace & """}")
                                  ctx.Response.OutputStream.Write(buf, 0, buf.Length)
                                  ctx.Response.Close()
                              End Sub)
        Try
            Dim oEDI As New Fennoza.SysB2CEDI.B2CEDI
            Assert.True(oEDI.SetService(o))
            Assert.True(oEDI.EDIExportData("B2C.Order", lID), oEDI.ErrorMessage)
            oServe.Wait(10000)
        Finally
            oListener.Stop()
        End Try
        Assert.Contains(strTrace, Uri.UnescapeDataString(strPosted))
        Assert.Contains("method=create", strPosted)
        Assert.Equal("CN" & strTrace, o.DB_ExecSelectSQLTable("Select B2CBarCode From B2CExpress Where ExpressID=" & lID).Rows(0)("B2CBarCode"))
    End Sub

    ' A valid order message is stored and answered as a success, its order number escaped in the reply.
    <Fact>
    Public Sub ImportsB2COrderMessage()
        Dim o = TestDB.Service()
        Dim strTrace As String = "I" & Guid.NewGuid.ToString("N").Substring(0, 10) & "&1"
        Dim oEDI As New Fennoza.SysB2CEDI.B2CEDI
        Assert.True(oEDI.SetService(o))
        Assert.True(oEDI.EDIImportData("B2C.OrderNew", "<message><head><msgType>NEW</msgType></head><body><ordeInforList><orderInfo><orderHead><orderID>" & System.Security.SecurityElement.Escape(strTrace) & "</orderID><consigneeName>Li Si</consigneeName></orderHead><orderDetailList/></orderInfo></ordeInforList></body></message>"), oEDI.ErrorMessage)
        Dim x = XElement.Parse(oEDI.EDIResult).Descendants("result").Single()
        Assert.Equal("True", x.Element("success").Value)
        Assert.Equal(strTrace, x.Element("poNo").Value)
        Assert.Equal(1, o.DB_ExecSelectSQLTable("Select ExpressID From B2CExpress Where B2CTraceCode='" & strTrace & "'").Rows.Count)
    End Sub
End Class
