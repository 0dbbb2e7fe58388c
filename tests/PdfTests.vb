Imports Xunit

' ExportPDF (017): one page with a text, a QR code and a bar code, read back with PdfPig and ZXing.
Public Class PdfTests
    <Fact>
    Public Sub WritesTextQrCodeAndBarCode()
        Dim oPDF As New Fennoza.AWSysPDF.ExportPDF(Nothing, iTextSharp.text.PageSize.A4)
        oPDF.AddText(20, 20, "Pick-up notice TMS-0017", 0, 12)
        oPDF.AddQRCode(20, 40, 4, "QR-TMS-0017")
        oPDF.AddBarCode(20, 100, 60, 15, False, "BC0017")
        Using oDoc = UglyToad.PdfPig.PdfDocument.Open(oPDF.ExportStream().ToArray())
            Dim oPage = oDoc.GetPage(1)
            Assert.Contains("Pick-up notice TMS-0017", oPage.Text)
            Dim lstCodes As New List(Of String)
            For Each oImage In oPage.GetImages()
                Dim bPng As Byte() = Nothing
                Assert.True(oImage.TryGetPng(bPng))
                Using oBmp As New System.Drawing.Bitmap(New IO.MemoryStream(bPng))
                    lstCodes.Add(New ZXing.BarcodeReader With {.Options = New ZXing.Common.DecodingOptions With {.TryHarder = True}}.Decode(oBmp)?.Text)
                End Using
            Next
            lstCodes.Sort()
            Assert.Equal({"BC0017", "QR-TMS-0017"}, lstCodes)
        End Using
    End Sub
End Class
