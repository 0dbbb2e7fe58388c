' Builds PDFs with ExportPDF and reads them back with PdfPig. The first test decodes the page's
' images with ZXing to show both codes are readable. The second writes a 140-row grid to a temp
' file and checks that it spans three pages.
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
                    ' TryHarder makes ZXing work harder on each image. Decode gives Nothing for an
                    ' image it cannot read, so ?. adds Nothing and the comparison below fails.
                    lstCodes.Add(New ZXing.BarcodeReader With {.Options = New ZXing.Common.DecodingOptions With {.TryHarder = True}}.Decode(oBmp)?.Text)
                End Using
            Next
            ' Sorting makes the check independent of the order in which the page returns its
            ' images.
            lstCodes.Sort()
            Assert.Equal({"BC0017", "QR-TMS-0017"}, lstCodes)
        End Using
    End Sub

    ' A grid too long for one page goes on over three pages: PageCount tells three, and ExportFile writes them to the file.
    <Fact>
    Public Sub GridOverThreePagesIsCountedAndWrittenToFile()
        Dim oTable As New System.Data.DataTable
        oTable.Columns.Add("CargoNo")
        oTable.Columns.Add("Qty")
        ' 140 rows are enough to run the grid over three A4 pages.
        For i As Integer = 1 To 140
            oTable.Rows.Add("CARGO-" & i, i.ToString)
        Next
        Dim oPDF As New Fennoza.AWSysPDF.ExportPDF(Nothing, iTextSharp.text.PageSize.A4)
        oPDF.AddGrid(20, 20, 20, 15, {60.0F, 30.0F}, {0, 1}, oTable, True)
        Dim strFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "GridOverThreePages" & Environment.TickCount & ".pdf")
        oPDF.ExportFile(strFile)
        Try
            Assert.Equal(3, oPDF.PageCount)
            Using oDoc = UglyToad.PdfPig.PdfDocument.Open(IO.File.ReadAllBytes(strFile))
                Assert.Equal(3, oDoc.NumberOfPages)
                ' The last row must land on the third page.
                Assert.Contains("CARGO-140", oDoc.GetPage(3).Text)
            End Using
        Finally
            ' Finally removes the temp file even when an assertion fails.
            IO.File.Delete(strFile)
        End Try
    End Sub
End Class
