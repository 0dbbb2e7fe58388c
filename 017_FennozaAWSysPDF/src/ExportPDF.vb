' Builds a PDF in memory with iTextSharp and lets callers place text, lines, rectangles, images,
' QR codes, Code 128 barcodes and data tables at positions given in millimetres from the page's
' top-left corner. The constructor creates the Document, binds a PdfWriter to a MemoryStream and
' opens the document, so drawing calls can follow at once. Each drawing method converts
' millimetres to PDF points with conMatrixToMM and flips the vertical axis against the current
' page height, since PDF measures upward from the bottom edge. Text and tables go to the writer's
' direct content, while lines, rectangles and images go to the layer beneath it. Pages come from
' AddPage or from the paging AddGrid, which raises GridNewPage for each continuation page; one of
' the Export methods must come last, because each of them closes the document.
Imports iTextSharp
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports Gma.QrCodeNet.Encoding
Imports Gma.QrCodeNet.Encoding.Windows.Render
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Web
Imports System.Text
Imports BarcodeLib


Public Class ExportPDF
    ''' <summary>
    ''' Points per millimetre (72 points per inch divided by 25.4 mm per inch). Multiplying a
    ''' millimetre value by it gives PDF points, so 10 mm becomes about 28.35 pt; dividing converts
    ''' points back to millimetres.
    ''' </summary>
    Dim conMatrixToMM As Single = 2.8346457
    ''' <summary>
    ''' Web page whose Response receives the PDF in ExportResponse. When it is Nothing, the
    ''' constructor registers the CJK resource assembly by bare file name and ExportResponse writes
    ''' nothing.
    ''' </summary>
    Dim oPage As System.Web.UI.Page = Nothing
    Dim strDefFontName As String = ""
    Dim strDefFontEncode As String = ""
    ''' <summary>
    ''' The document, its writer and the memory buffer are created together in the constructor. The
    ''' writer streams every page into oMemory, which the Export methods then hand out or copy.
    ''' </summary>
    Private oPDF As Document = Nothing
    Private oMemory As MemoryStream = Nothing
    Private oWriter As PdfWriter = Nothing
    ''' <summary>
    ''' Base font used only for table cells and headers in the AddGrid methods. The text methods
    ''' load their own font through MakeFont on every call.
    ''' </summary>
    Dim oDefFont As BaseFont
    Dim lDefFontSize As Integer
    ''' <summary>
    ''' Paper size used by the paging AddGrid to work out how many millimetres of rows fit on a
    ''' page. It is set by the constructor and by AddPage(oPageSize), but AddPage() without
    ''' arguments leaves it unchanged.
    ''' </summary>
    Dim oPaper As Rectangle
    ''' <summary>
    ''' Running page count that starts at 1 and rises with each AddPage. The paging AddGrid resets
    ''' it to 1 and then sets it to the number of pages its table used, so pages added before that
    ''' call drop out of the count.
    ''' </summary>
    Dim lTotalPage As Integer = 1
    ''' <summary>
    ''' Download name sent by ExportResponse. When it is empty, no Content-Disposition header is
    ''' added.
    ''' </summary>
    Dim strFileName As String = ""

    ''' <summary>
    ''' Exposes the underlying iTextSharp Document typed as Object, so callers must cast it before
    ''' use.
    ''' </summary>
    Public ReadOnly Property PDFDoc As Object
        Get
            Return oPDF
        End Get
    End Property

    Public Property FontSize() As Integer
        Get
            Return lDefFontSize
        End Get
        Set(value As Integer)
            lDefFontSize = value
        End Set
    End Property
    ''' <summary>
    ''' Value of lTotalPage. AddPage and the paging AddGrid keep it up to date; the other drawing
    ''' calls leave it unchanged.
    ''' </summary>
    Public ReadOnly Property PageCount() As Integer
        Get
            Return lTotalPage
        End Get
    End Property
    Public Property FileName() As String
        Get
            Return strFileName
        End Get
        Set(value As String)
            strFileName = value
        End Set
    End Property
    ''' <summary>
    ''' Replaces the font and size used for grid cells. The font is referenced rather than embedded,
    ''' and it can only be loaded because the constructor has already registered the CJK resource
    ''' assembly.
    ''' </summary>
    Public Sub MakeDefFont(ByVal strDefFont As String, ByVal lFontSize As Integer, Optional ByVal strDefEncode As String = "UniGB-UCS2-H")
        oDefFont = BaseFont.CreateFont(strDefFont, strDefEncode, BaseFont.NOT_EMBEDDED)
        lDefFontSize = lFontSize
    End Sub

    ''' <summary>
    ''' The default font name and encoding select a CJK font from the iTextAsian resource package,
    ''' and the default size of 9 becomes the fallback for every method whose size argument is 0.
    ''' </summary>
    Public Sub New(oOwnPage As System.Web.UI.Page, oPageSize As Object, Optional lFontSize As Integer = 9, Optional strDefFont As String = "STSong-Light,Bold", Optional strDefEncode As String = "UniGB-UCS2-H")
        oPaper = oPageSize
        oPDF = New Document(oPageSize)
        oPage = oOwnPage
        lDefFontSize = lFontSize
        strDefFontName = strDefFont
        strDefFontEncode = strDefEncode
        oMemory = New MemoryStream()
        ' The writer has to be attached to the document before Open is called; otherwise the
        ' document has no output and nothing reaches oMemory.
        oWriter = PdfWriter.GetInstance(oPDF, oMemory)
        ' Inside a web application the resource assembly is looked up under the application's bin
        ' folder. Without a page, the bare file name is resolved from the process's working
        ' location.
        If oPage IsNot Nothing Then
            '设置字体
            BaseFont.AddToResourceSearch(System.AppDomain.CurrentDomain.SetupInformation.ApplicationBase.ToString() + "\bin\iTextAsian.dll")
        Else
            BaseFont.AddToResourceSearch("iTextAsian.dll")               '装载中文包
        End If
        ' The default font must be created after the resource assembly is registered, because both
        ' the font and the encoding are read from that package.
        oDefFont = BaseFont.CreateFont(strDefFontName, strDefFontEncode, BaseFont.NOT_EMBEDDED)
        ' Opening here means the first page exists as soon as the constructor returns, so callers
        ' can draw without any extra setup step.
        oPDF.Open()
    End Sub

    ''' <summary>
    ''' Turns a display font name into an embedded BaseFont. The name is mapped to a file path
    ''' first, and the caller's encoding is applied; every text method passes Identity-H so that
    ''' Unicode text, Chinese included, is encoded by glyph id.
    ''' </summary>
    Private Function MakeFont(ByVal strFontName As String, ByVal strFontEncode As String) As BaseFont
        Dim oFont As BaseFont
        Dim strFontPath As String

        ' An empty or unknown name still yields a path, because FontNameToPath falls back to
        ' SimSun; MakeFont therefore never receives an empty path.
        strFontPath = FontNameToPath(strFontName)
        Try
            ' Embedding puts the font data into the PDF, so the output does not depend on fonts
            ' installed on the viewing machine.
            oFont = BaseFont.CreateFont(strFontPath, strFontEncode, BaseFont.EMBEDDED)
        Catch ex As Exception
            G_WriteDebug("设置字体", strFontName)
            G_WriteDebug("设置字体", ex.Message)
            ' If the mapped file cannot be loaded, the text falls back to the PDFFontFile setting (else DejaVu Sans) instead of
            ' failing. The requested name and the error are written to the debug log first.
            oFont = BaseFont.CreateFont(If(System.Configuration.ConfigurationManager.AppSettings("PDFFontFile"), "/usr/share/fonts/truetype/dejavu/DejaVuSans.ttf"), "Identity-H", BaseFont.EMBEDDED)
            Return oFont
        End Try
        Return oFont
    End Function

    ''' <summary>
    ''' Maps a font's display name (English, or Chinese for several CJK faces) to a file under the
    ''' Windows fonts folder. Some Chinese names and their pinyin names point to the same file, for
    ''' example STKaiti and 华文楷体.
    ''' </summary>
    Private Function FontNameToPath(strFontName As String) As String
        Try
            Select Case strFontName
                ' The ",0" suffix tells iTextSharp to take the first face stored inside a TrueType
                ' collection (.ttc) file.
                Case "宋体" : Return "C:\Windows\Fonts\simsun.ttc,0"
                Case "Agency FB" : Return "C:\Windows\Fonts\AGENCYR.TTF"
                Case "Agency FB Bold" : Return "C:\Windows\Fonts\AGENCYB.TTF"
                Case "Algerian" : Return "C:\Windows\Fonts\ALGER.TTF"
                Case "Arial" : Return "C:\Windows\Fonts\arial.ttf"
                Case "Arial Black" : Return "C:\Windows\Fonts\ariblk.ttf"
                Case "Arial Bold" : Return "C:\Windows\Fonts\arialbd.ttf"
                Case "Arial Bold Italic" : Return "C:\Windows\Fonts\arialbi.ttf"
                Case "Arial Italic" : Return "C:\Windows\Fonts\ariali.ttf"
                Case "Arial Narrow" : Return "C:\Windows\Fonts\ARIALN.TTF"
                Case "Arial Narrow Bold" : Return "C:\Windows\Fonts\ARIALNB.TTF"
                Case "Arial Narrow Bold Italic" : Return "C:\Windows\Fonts\ARIALNBI.TTF"
                Case "Arial Narrow Italic" : Return "C:\Windows\Fonts\ARIALNI.TTF"
                Case "Arial Rounded MT Bold" : Return "C:\Windows\Fonts\ARLRDBD.TTF"
                Case "Arial Unicode MS" : Return "C:\Windows\Fonts\ARIALUNI.TTF"
                Case "Bahnschrift" : Return "C:\Windows\Fonts\bahnschrift.ttf"
                Case "Baskerville Old Face" : Return "C:\Windows\Fonts\BASKVILL.TTF"
                Case "Bauhaus 93" : Return "C:\Windows\Fonts\BAUHS93.TTF"
                Case "Bell MT" : Return "C:\Windows\Fonts\BELL.TTF"
                Case "Bell MT Bold" : Return "C:\Windows\Fonts\BELLB.TTF"
                Case "Bell MT Italic" : Return "C:\Windows\Fonts\BELLI.TTF"
                Case "Berlin Sans FB" : Return "C:\Windows\Fonts\BRLNSR.TTF"
                Case "Berlin Sans FB Bold" : Return "C:\Windows\Fonts\BRLNSB.TTF"
                Case "Berlin Sans FB Demi Bold" : Return "C:\Windows\Fonts\BRLNSDB.TTF"
                Case "Bernard MT Condensed" : Return "C:\Windows\Fonts\BERNHC.TTF"
                Case "Blackadder ITC" : Return "C:\Windows\Fonts\ITCBLKAD.TTF"
                Case "Bodoni MT" : Return "C:\Windows\Fonts\BOD_R.TTF"
                Case "Bodoni MT Black" : Return "C:\Windows\Fonts\BOD_BLAR.TTF"
                Case "Bodoni MT Black Italic" : Return "C:\Windows\Fonts\BOD_BLAI.TTF"
                Case "Bodoni MT Bold" : Return "C:\Windows\Fonts\BOD_B.TTF"
                Case "Bodoni MT Bold Italic" : Return "C:\Windows\Fonts\BOD_BI.TTF"
                Case "Bodoni MT Condensed" : Return "C:\Windows\Fonts\BOD_CR.TTF"
                Case "Bodoni MT Condensed Bold" : Return "C:\Windows\Fonts\BOD_CB.TTF"
                Case "Bodoni MT Condensed Bold Italic" : Return "C:\Windows\Fonts\BOD_CBI.TTF"
                Case "Bodoni MT Condensed Italic" : Return "C:\Windows\Fonts\BOD_CI.TTF"
                Case "Bodoni MT Italic" : Return "C:\Windows\Fonts\BOD_I.TTF"
                Case "Bodoni MT Poster Compressed" : Return "C:\Windows\Fonts\BOD_PSTC.TTF"
                Case "Book Antiqua" : Return "C:\Windows\Fonts\BKANT.TTF"
                Case "Book Antiqua Bold" : Return "C:\Windows\Fonts\ANTQUAB.TTF"
                Case "Book Antiqua Bold Italic" : Return "C:\Windows\Fonts\ANTQUABI.TTF"
                Case "Book Antiqua Italic" : Return "C:\Windows\Fonts\ANTQUAI.TTF"
                Case "Bookman Old Style" : Return "C:\Windows\Fonts\BOOKOS.TTF"
                Case "Bookman Old Style Bold" : Return "C:\Windows\Fonts\BOOKOSB.TTF"
                Case "Bookman Old Style Bold Italic" : Return "C:\Windows\Fonts\BOOKOSBI.TTF"
                Case "Bookman Old Style Italic" : Return "C:\Windows\Fonts\BOOKOSI.TTF"
                Case "Bookshelf Symbol 7" : Return "C:\Windows\Fonts\BSSYM7.TTF"
                Case "Bradley Hand ITC" : Return "C:\Windows\Fonts\BRADHITC.TTF"
                Case "Britannic Bold" : Return "C:\Windows\Fonts\BRITANIC.TTF"
                Case "Broadway" : Return "C:\Windows\Fonts\BROADW.TTF"
                Case "Brush Script MT Italic" : Return "C:\Windows\Fonts\BRUSHSCI.TTF"
                Case "Buxton Sketch" : Return "C:\Windows\Fonts\BuxtonSketch.ttf"
                Case "C39HrP48DlTt" : Return "C:\Windows\Fonts\C39HrP48DlTt.TTF"
                Case "C39HrP72DmTt" : Return "C:\Windows\Fonts\C39HrP72DmTt.TTF"
                Case "Calibri" : Return "C:\Windows\Fonts\calibri.ttf"
                Case "Calibri Bold" : Return "C:\Windows\Fonts\calibrib.ttf"
                Case "Calibri Bold Italic" : Return "C:\Windows\Fonts\calibriz.ttf"
                Case "Calibri Italic" : Return "C:\Windows\Fonts\calibrii.ttf"
                Case "Calibri Light" : Return "C:\Windows\Fonts\calibril.ttf"
                Case "Calibri Light Italic" : Return "C:\Windows\Fonts\calibrili.ttf"
                Case "Californian FB" : Return "C:\Windows\Fonts\CALIFR.TTF"
                Case "Californian FB Bold" : Return "C:\Windows\Fonts\CALIFB.TTF"
                Case "Californian FB Italic" : Return "C:\Windows\Fonts\CALIFI.TTF"
                Case "Calisto MT" : Return "C:\Windows\Fonts\CALIST.TTF"
                Case "Calisto MT Bold" : Return "C:\Windows\Fonts\CALISTB.TTF"
                Case "Calisto MT Bold Italic" : Return "C:\Windows\Fonts\CALISTBI.TTF"
                Case "Calisto MT Italic" : Return "C:\Windows\Fonts\CALISTI.TTF"
                Case "Cambria Bold" : Return "C:\Windows\Fonts\cambriab.ttf"
                Case "Cambria Bold Italic" : Return "C:\Windows\Fonts\cambriaz.ttf"
                Case "Cambria Italic" : Return "C:\Windows\Fonts\cambriai.ttf"
                Case "Candara" : Return "C:\Windows\Fonts\candara.ttf"
                Case "Candara Bold" : Return "C:\Windows\Fonts\candarab.ttf"
                Case "Candara Bold Italic" : Return "C:\Windows\Fonts\candaraz.ttf"
                Case "Candara Italic" : Return "C:\Windows\Fonts\candarai.ttf"
                Case "Castellar" : Return "C:\Windows\Fonts\CASTELAR.TTF"
                Case "Centaur" : Return "C:\Windows\Fonts\CENTAUR.TTF"
                Case "Century" : Return "C:\Windows\Fonts\CENTURY.TTF"
                Case "Century Gothic" : Return "C:\Windows\Fonts\GOTHIC.TTF"
                Case "Century Gothic Bold" : Return "C:\Windows\Fonts\GOTHICB.TTF"
                Case "Century Gothic Bold Italic" : Return "C:\Windows\Fonts\GOTHICBI.TTF"
                Case "Century Gothic Italic" : Return "C:\Windows\Fonts\GOTHICI.TTF"
                Case "Century Schoolbook" : Return "C:\Windows\Fonts\CENSCBK.TTF"
                Case "Century Schoolbook Bold" : Return "C:\Windows\Fonts\SCHLBKB.TTF"
                Case "Century Schoolbook Bold Italic" : Return "C:\Windows\Fonts\SCHLBKBI.TTF"
                Case "Century Schoolbook Italic" : Return "C:\Windows\Fonts\SCHLBKI.TTF"
                Case "Chiller" : Return "C:\Windows\Fonts\CHILLER.TTF"
                Case "Colonna MT" : Return "C:\Windows\Fonts\COLONNA.TTF"
                Case "Comic Sans MS" : Return "C:\Windows\Fonts\comic.ttf"
                Case "Comic Sans MS Bold" : Return "C:\Windows\Fonts\comicbd.ttf"
                Case "Comic Sans MS Bold Italic" : Return "C:\Windows\Fonts\comicz.ttf"
                Case "Comic Sans MS Italic" : Return "C:\Windows\Fonts\comici.ttf"
                Case "Consolas" : Return "C:\Windows\Fonts\consola.ttf"
                Case "Consolas Bold" : Return "C:\Windows\Fonts\consolab.ttf"
                Case "Consolas Bold Italic" : Return "C:\Windows\Fonts\consolaz.ttf"
                Case "Consolas Italic" : Return "C:\Windows\Fonts\consolai.ttf"
                Case "Constantia" : Return "C:\Windows\Fonts\constan.ttf"
                Case "Constantia Bold" : Return "C:\Windows\Fonts\constanb.ttf"
                Case "Constantia Bold Italic" : Return "C:\Windows\Fonts\constanz.ttf"
                Case "Constantia Italic" : Return "C:\Windows\Fonts\constani.ttf"
                Case "Cooper Black" : Return "C:\Windows\Fonts\COOPBL.TTF"
                Case "Copperplate Gothic Bold" : Return "C:\Windows\Fonts\COPRGTB.TTF"
                Case "Copperplate Gothic Light" : Return "C:\Windows\Fonts\COPRGTL.TTF"
                Case "Corbel" : Return "C:\Windows\Fonts\corbel.ttf"
                Case "Corbel Bold" : Return "C:\Windows\Fonts\corbelb.ttf"
                Case "Corbel Bold Italic" : Return "C:\Windows\Fonts\corbelz.ttf"
                Case "Corbel Italic" : Return "C:\Windows\Fonts\corbeli.ttf"
                Case "Courier New" : Return "C:\Windows\Fonts\cour.ttf"
                Case "Courier New Bold" : Return "C:\Windows\Fonts\courbd.ttf"
                Case "Courier New Bold Italic" : Return "C:\Windows\Fonts\courbi.ttf"
                Case "Courier New Italic" : Return "C:\Windows\Fonts\couri.ttf"
                Case "Curlz MT" : Return "C:\Windows\Fonts\CURLZ___.TTF"
                Case "DengXian" : Return "C:\Windows\Fonts\Deng.ttf"
                Case "DengXian Bold" : Return "C:\Windows\Fonts\Dengb.ttf"
                Case "DengXian Light" : Return "C:\Windows\Fonts\Dengl.ttf"
                Case "Ebrima" : Return "C:\Windows\Fonts\ebrima.ttf"
                Case "Ebrima Bold" : Return "C:\Windows\Fonts\ebrimabd.ttf"
                Case "Edwardian Script ITC" : Return "C:\Windows\Fonts\ITCEDSCR.TTF"
                Case "Elephant" : Return "C:\Windows\Fonts\ELEPHNT.TTF"
                Case "Elephant Italic" : Return "C:\Windows\Fonts\ELEPHNTI.TTF"
                Case "Engravers MT" : Return "C:\Windows\Fonts\ENGR.TTF"
                Case "Eras Bold ITC" : Return "C:\Windows\Fonts\ERASBD.TTF"
                Case "Eras Demi ITC" : Return "C:\Windows\Fonts\ERASDEMI.TTF"
                Case "Eras Light ITC" : Return "C:\Windows\Fonts\ERASLGHT.TTF"
                Case "Eras Medium ITC" : Return "C:\Windows\Fonts\ERASMD.TTF"
                Case "FangSong" : Return "C:\Windows\Fonts\simfang.ttf"
                Case "Felix Titling" : Return "C:\Windows\Fonts\FELIXTI.TTF"
                Case "Footlight MT Light" : Return "C:\Windows\Fonts\FTLTLT.TTF"
                Case "Forte" : Return "C:\Windows\Fonts\FORTE.TTF"
                Case "Franklin Gothic Book" : Return "C:\Windows\Fonts\FRABK.TTF"
                Case "Franklin Gothic Book Italic" : Return "C:\Windows\Fonts\FRABKIT.TTF"
                Case "Franklin Gothic Demi" : Return "C:\Windows\Fonts\FRADM.TTF"
                Case "Franklin Gothic Demi Cond" : Return "C:\Windows\Fonts\FRADMCN.TTF"
                Case "Franklin Gothic Demi Italic" : Return "C:\Windows\Fonts\FRADMIT.TTF"
                Case "Franklin Gothic Heavy" : Return "C:\Windows\Fonts\FRAHV.TTF"
                Case "Franklin Gothic Heavy Italic" : Return "C:\Windows\Fonts\FRAHVIT.TTF"
                Case "Franklin Gothic Medium" : Return "C:\Windows\Fonts\framd.ttf"
                Case "Franklin Gothic Medium Cond" : Return "C:\Windows\Fonts\FRAMDCN.TTF"
                Case "Franklin Gothic Medium Italic" : Return "C:\Windows\Fonts\framdit.ttf"
                Case "Freestyle Script" : Return "C:\Windows\Fonts\FREESCPT.TTF"
                Case "French Script MT" : Return "C:\Windows\Fonts\FRSCRIPT.TTF"
                Case "FZShuTi" : Return "C:\Windows\Fonts\FZSTK.TTF"
                Case "FZYaoTi" : Return "C:\Windows\Fonts\FZYTK.TTF"
                Case "Gabriola" : Return "C:\Windows\Fonts\Gabriola.ttf"
                Case "Gadugi" : Return "C:\Windows\Fonts\gadugi.ttf"
                Case "Gadugi Bold" : Return "C:\Windows\Fonts\gadugib.ttf"
                Case "Garamond" : Return "C:\Windows\Fonts\GARA.TTF"
                Case "Garamond Bold" : Return "C:\Windows\Fonts\GARABD.TTF"
                Case "Garamond Italic" : Return "C:\Windows\Fonts\GARAIT.TTF"
                Case "Georgia" : Return "C:\Windows\Fonts\georgia.ttf"
                Case "Georgia Bold" : Return "C:\Windows\Fonts\georgiab.ttf"
                Case "Georgia Bold Italic" : Return "C:\Windows\Fonts\georgiaz.ttf"
                Case "Georgia Italic" : Return "C:\Windows\Fonts\georgiai.ttf"
                Case "Gigi" : Return "C:\Windows\Fonts\GIGI.TTF"
                Case "Gill Sans MT" : Return "C:\Windows\Fonts\GIL_____.TTF"
                Case "Gill Sans MT Bold" : Return "C:\Windows\Fonts\GILB____.TTF"
                Case "Gill Sans MT Bold Italic" : Return "C:\Windows\Fonts\GILBI___.TTF"
                Case "Gill Sans MT Condensed" : Return "C:\Windows\Fonts\GILC____.TTF"
                Case "Gill Sans MT Ext Condensed Bold" : Return "C:\Windows\Fonts\GLSNECB.TTF"
                Case "Gill Sans MT Italic" : Return "C:\Windows\Fonts\GILI____.TTF"
                Case "Gill Sans Ultra Bold" : Return "C:\Windows\Fonts\GILSANUB.TTF"
                Case "Gill Sans Ultra Bold Condensed" : Return "C:\Windows\Fonts\GILLUBCD.TTF"
                Case "Gloucester MT Extra Condensed" : Return "C:\Windows\Fonts\GLECB.TTF"
                Case "Goudy Old Style" : Return "C:\Windows\Fonts\GOUDOS.TTF"
                Case "Goudy Old Style Bold" : Return "C:\Windows\Fonts\GOUDOSB.TTF"
                Case "Goudy Old Style Italic" : Return "C:\Windows\Fonts\GOUDOSI.TTF"
                Case "Goudy Stout" : Return "C:\Windows\Fonts\GOUDYSTO.TTF"
                Case "Haettenschweiler" : Return "C:\Windows\Fonts\HATTEN.TTF"
                Case "Harlow Solid Italic" : Return "C:\Windows\Fonts\HARLOWSI.TTF"
                Case "Harrington" : Return "C:\Windows\Fonts\HARNGTON.TTF"
                Case "High Tower Text" : Return "C:\Windows\Fonts\HTOWERT.TTF"
                Case "High Tower Text Italic" : Return "C:\Windows\Fonts\HTOWERTI.TTF"
                Case "Holo MDL2 Assets" : Return "C:\Windows\Fonts\holomdl2.ttf"
                Case "Impact" : Return "C:\Windows\Fonts\impact.ttf"
                Case "Imprint MT Shadow" : Return "C:\Windows\Fonts\IMPRISHA.TTF"
                Case "Informal Roman" : Return "C:\Windows\Fonts\INFROMAN.TTF"
                Case "Ink Free" : Return "C:\Windows\Fonts\Inkfree.ttf"
                Case "Javanese Text" : Return "C:\Windows\Fonts\javatext.ttf"
                Case "Jokerman" : Return "C:\Windows\Fonts\JOKERMAN.TTF"
                Case "Juice ITC" : Return "C:\Windows\Fonts\JUICE___.TTF"
                Case "KaiTi" : Return "C:\Windows\Fonts\simkai.ttf"
                Case "Kristen ITC" : Return "C:\Windows\Fonts\ITCKRIST.TTF"
                Case "Kunstler Script" : Return "C:\Windows\Fonts\KUNSTLER.TTF"
                Case "Leelawadee UI" : Return "C:\Windows\Fonts\leelawui.ttf"
                Case "Leelawadee UI Bold" : Return "C:\Windows\Fonts\leelauib.ttf"
                Case "Leelawadee UI Semilight" : Return "C:\Windows\Fonts\leeluisl.ttf"
                Case "LiSu" : Return "C:\Windows\Fonts\SIMLI.TTF"
                Case "Lucida Bright" : Return "C:\Windows\Fonts\LBRITE.TTF"
                Case "Lucida Bright Demibold" : Return "C:\Windows\Fonts\LBRITED.TTF"
                Case "Lucida Bright Demibold Italic" : Return "C:\Windows\Fonts\LBRITEDI.TTF"
                Case "Lucida Bright Italic" : Return "C:\Windows\Fonts\LBRITEI.TTF"
                Case "Lucida Calligraphy Italic" : Return "C:\Windows\Fonts\LCALLIG.TTF"
                Case "Lucida Console" : Return "C:\Windows\Fonts\lucon.TTF"
                Case "Lucida Fax Demibold" : Return "C:\Windows\Fonts\LFAXD.TTF"
                Case "Lucida Fax Demibold Italic" : Return "C:\Windows\Fonts\LFAXDI.TTF"
                Case "Lucida Fax Italic" : Return "C:\Windows\Fonts\LFAXI.TTF"
                Case "Lucida Fax Regular" : Return "C:\Windows\Fonts\LFAX.TTF"
                Case "Lucida Handwriting Italic" : Return "C:\Windows\Fonts\LHANDW.TTF"
                Case "Lucida Sans Demibold Italic" : Return "C:\Windows\Fonts\LSANSDI.TTF"
                Case "Lucida Sans Demibold Roman" : Return "C:\Windows\Fonts\LSANSD.TTF"
                Case "Lucida Sans Italic" : Return "C:\Windows\Fonts\LSANSI.TTF"
                Case "Lucida Sans Regular" : Return "C:\Windows\Fonts\LSANS.TTF"
                Case "Lucida Sans Typewriter Bold" : Return "C:\Windows\Fonts\LTYPEB.TTF"
                Case "Lucida Sans Typewriter Bold Oblique" : Return "C:\Windows\Fonts\LTYPEBO.TTF"
                Case "Lucida Sans Typewriter Oblique" : Return "C:\Windows\Fonts\LTYPEO.TTF"
                Case "Lucida Sans Typewriter Regular" : Return "C:\Windows\Fonts\LTYPE.TTF"
                Case "Lucida Sans Unicode" : Return "C:\Windows\Fonts\l_10646.ttf"
                Case "Magneto Bold" : Return "C:\Windows\Fonts\MAGNETOB.TTF"
                Case "Maiandra GD" : Return "C:\Windows\Fonts\MAIAN.TTF"
                Case "Malgun Gothic" : Return "C:\Windows\Fonts\malgun.ttf"
                Case "Malgun Gothic Bold" : Return "C:\Windows\Fonts\malgunbd.ttf"
                Case "Malgun Gothic SemiLight" : Return "C:\Windows\Fonts\malgunsl.ttf"
                Case "Matura MT Script Capitals" : Return "C:\Windows\Fonts\MATURASC.TTF"
                Case "Microsoft Himalaya" : Return "C:\Windows\Fonts\himalaya.ttf"
                Case "Microsoft New Tai Lue" : Return "C:\Windows\Fonts\ntailu.ttf"
                Case "Microsoft New Tai Lue Bold" : Return "C:\Windows\Fonts\ntailub.ttf"
                Case "Microsoft PhagsPa" : Return "C:\Windows\Fonts\phagspa.ttf"
                Case "Microsoft PhagsPa Bold" : Return "C:\Windows\Fonts\phagspab.ttf"
                Case "Microsoft Sans Serif" : Return "C:\Windows\Fonts\micross.ttf"
                Case "Microsoft Tai Le" : Return "C:\Windows\Fonts\taile.ttf"
                Case "Microsoft Tai Le Bold" : Return "C:\Windows\Fonts\taileb.ttf"
                Case "Microsoft Yi Baiti" : Return "C:\Windows\Fonts\msyi.ttf"
                Case "Mistral" : Return "C:\Windows\Fonts\MISTRAL.TTF"
                Case "Modern No. 20" : Return "C:\Windows\Fonts\MOD20.TTF"
                Case "Mongolian Baiti" : Return "C:\Windows\Fonts\monbaiti.ttf"
                Case "Monotype Corsiva" : Return "C:\Windows\Fonts\MTCORSVA.TTF"
                Case "MS Outlook" : Return "C:\Windows\Fonts\OUTLOOK.TTF"
                Case "MS Reference Sans Serif" : Return "C:\Windows\Fonts\REFSAN.TTF"
                Case "MS Reference Specialty" : Return "C:\Windows\Fonts\REFSPCL.TTF"
                Case "MV Boli" : Return "C:\Windows\Fonts\mvboli.ttf"
                Case "Myanmar Text" : Return "C:\Windows\Fonts\mmrtext.ttf"
                Case "Myanmar Text Bold" : Return "C:\Windows\Fonts\mmrtextb.ttf"
                Case "Niagara Engraved" : Return "C:\Windows\Fonts\NIAGENG.TTF"
                Case "Niagara Solid" : Return "C:\Windows\Fonts\NIAGSOL.TTF"
                Case "Nirmala UI" : Return "C:\Windows\Fonts\Nirmala.ttf"
                Case "Nirmala UI Bold" : Return "C:\Windows\Fonts\NirmalaB.ttf"
                Case "Nirmala UI Semilight" : Return "C:\Windows\Fonts\NirmalaS.ttf"
                Case "OCR A Extended" : Return "C:\Windows\Fonts\OCRAEXT.TTF"
                Case "Old English Text MT" : Return "C:\Windows\Fonts\OLDENGL.TTF"
                Case "Onyx" : Return "C:\Windows\Fonts\ONYX.TTF"
                Case "Palace Script MT" : Return "C:\Windows\Fonts\PALSCRI.TTF"
                Case "Palatino Linotype" : Return "C:\Windows\Fonts\pala.ttf"
                Case "Palatino Linotype Bold" : Return "C:\Windows\Fonts\palab.ttf"
                Case "Palatino Linotype Bold Italic" : Return "C:\Windows\Fonts\palabi.ttf"
                Case "Palatino Linotype Italic" : Return "C:\Windows\Fonts\palai.ttf"
                Case "Papyrus" : Return "C:\Windows\Fonts\PAPYRUS.TTF"
                Case "Parchment" : Return "C:\Windows\Fonts\PARCHM.TTF"
                Case "Perpetua" : Return "C:\Windows\Fonts\PER_____.TTF"
                Case "Perpetua Bold" : Return "C:\Windows\Fonts\PERB____.TTF"
                Case "Perpetua Bold Italic" : Return "C:\Windows\Fonts\PERBI___.TTF"
                Case "Perpetua Italic" : Return "C:\Windows\Fonts\PERI____.TTF"
                Case "Perpetua Titling MT Bold" : Return "C:\Windows\Fonts\PERTIBD.TTF"
                Case "Perpetua Titling MT Light" : Return "C:\Windows\Fonts\PERTILI.TTF"
                Case "Playbill" : Return "C:\Windows\Fonts\PLAYBILL.TTF"
                Case "Poor Richard" : Return "C:\Windows\Fonts\POORICH.TTF"
                Case "Pristina" : Return "C:\Windows\Fonts\PRISTINA.TTF"
                Case "Rage Italic" : Return "C:\Windows\Fonts\RAGE.TTF"
                Case "Ravie" : Return "C:\Windows\Fonts\RAVIE.TTF"
                Case "Rockwell" : Return "C:\Windows\Fonts\ROCK.TTF"
                Case "Rockwell Bold" : Return "C:\Windows\Fonts\ROCKB.TTF"
                Case "Rockwell Bold Italic" : Return "C:\Windows\Fonts\ROCKBI.TTF"
                Case "Rockwell Condensed" : Return "C:\Windows\Fonts\ROCC____.TTF"
                Case "Rockwell Condensed Bold" : Return "C:\Windows\Fonts\ROCCB___.TTF"
                Case "Rockwell Extra Bold" : Return "C:\Windows\Fonts\ROCKEB.TTF"
                Case "Rockwell Italic" : Return "C:\Windows\Fonts\ROCKI.TTF"
                Case "Script MT Bold" : Return "C:\Windows\Fonts\SCRIPTBL.TTF"
                Case "Segoe Marker" : Return "C:\Windows\Fonts\SegoeMarker.ttf"
                Case "Segoe MDL2 Assets" : Return "C:\Windows\Fonts\segmdl2.ttf"
                Case "Segoe Print" : Return "C:\Windows\Fonts\segoepr.ttf"
                Case "Segoe Print Bold" : Return "C:\Windows\Fonts\segoeprb.ttf"
                Case "Segoe Script" : Return "C:\Windows\Fonts\segoesc.ttf"
                Case "Segoe Script Bold" : Return "C:\Windows\Fonts\segoescb.ttf"
                Case "Segoe UI" : Return "C:\Windows\Fonts\segoeui.ttf"
                Case "Segoe UI Black" : Return "C:\Windows\Fonts\seguibl.ttf"
                Case "Segoe UI Black Italic" : Return "C:\Windows\Fonts\seguibli.ttf"
                Case "Segoe UI Bold" : Return "C:\Windows\Fonts\segoeuib.ttf"
                Case "Segoe UI Bold Italic" : Return "C:\Windows\Fonts\segoeuiz.ttf"
                Case "Segoe UI Emoji" : Return "C:\Windows\Fonts\seguiemj.ttf"
                Case "Segoe UI Historic" : Return "C:\Windows\Fonts\seguihis.ttf"
                Case "Segoe UI Italic" : Return "C:\Windows\Fonts\segoeuii.ttf"
                Case "Segoe UI Light" : Return "C:\Windows\Fonts\segoeuil.ttf"
                Case "Segoe UI Light Italic" : Return "C:\Windows\Fonts\seguili.ttf"
                Case "Segoe UI Semibold" : Return "C:\Windows\Fonts\seguisb.ttf"
                Case "Segoe UI Semibold Italic" : Return "C:\Windows\Fonts\seguisbi.ttf"
                Case "Segoe UI Semilight" : Return "C:\Windows\Fonts\segoeuisl.ttf"
                Case "Segoe UI Semilight Italic" : Return "C:\Windows\Fonts\seguisli.ttf"
                Case "Segoe UI Symbol" : Return "C:\Windows\Fonts\seguisym.ttf"
                Case "Showcard Gothic" : Return "C:\Windows\Fonts\SHOWG.TTF"
                Case "SimHei" : Return "C:\Windows\Fonts\simhei.ttf"
                Case "SimSun-ExtB" : Return "C:\Windows\Fonts\simsunb.ttf"
                Case "SketchFlow Print" : Return "C:\Windows\Fonts\SketchFlow Print.ttf"
                Case "Snap ITC" : Return "C:\Windows\Fonts\SNAP____.TTF"
                Case "STCaiyun" : Return "C:\Windows\Fonts\STCAIYUN.TTF"
                Case "Stencil" : Return "C:\Windows\Fonts\STENCIL.TTF"
                Case "STFangsong" : Return "C:\Windows\Fonts\STFANGSO.TTF"
                Case "STHupo" : Return "C:\Windows\Fonts\STHUPO.TTF"
                Case "STKaiti" : Return "C:\Windows\Fonts\STKAITI.TTF"
                Case "STLiti" : Return "C:\Windows\Fonts\STLITI.TTF"
                Case "STSong" : Return "C:\Windows\Fonts\STSONG.TTF"
                Case "STXihei" : Return "C:\Windows\Fonts\STXIHEI.TTF"
                Case "STXingkai" : Return "C:\Windows\Fonts\STXINGKA.TTF"
                Case "STXinwei" : Return "C:\Windows\Fonts\STXINWEI.TTF"
                Case "STZhongsong" : Return "C:\Windows\Fonts\STZHONGS.TTF"
                Case "Sylfaen" : Return "C:\Windows\Fonts\sylfaen.ttf"
                Case "Symbol" : Return "C:\Windows\Fonts\symbol.ttf"
                Case "Tahoma" : Return "C:\Windows\Fonts\tahoma.ttf"
                Case "Tahoma Bold" : Return "C:\Windows\Fonts\tahomabd.ttf"
                Case "Tempus Sans ITC" : Return "C:\Windows\Fonts\TEMPSITC.TTF"
                Case "Times New Roman" : Return "C:\Windows\Fonts\times.ttf"
                Case "Times New Roman Bold" : Return "C:\Windows\Fonts\timesbd.ttf"
                Case "Times New Roman Bold Italic" : Return "C:\Windows\Fonts\timesbi.ttf"
                Case "Times New Roman Italic" : Return "C:\Windows\Fonts\timesi.ttf"
                Case "Trebuchet MS" : Return "C:\Windows\Fonts\trebuc.ttf"
                Case "Trebuchet MS Bold" : Return "C:\Windows\Fonts\trebucbd.ttf"
                Case "Trebuchet MS Bold Italic" : Return "C:\Windows\Fonts\trebucbi.ttf"
                Case "Trebuchet MS Italic" : Return "C:\Windows\Fonts\trebucit.ttf"
                Case "Tw Cen MT" : Return "C:\Windows\Fonts\TCM_____.TTF"
                Case "Tw Cen MT Bold" : Return "C:\Windows\Fonts\TCB_____.TTF"
                Case "Tw Cen MT Bold Italic" : Return "C:\Windows\Fonts\TCBI____.TTF"
                Case "Tw Cen MT Condensed" : Return "C:\Windows\Fonts\TCCM____.TTF"
                Case "Tw Cen MT Condensed Bold" : Return "C:\Windows\Fonts\TCCB____.TTF"
                Case "Tw Cen MT Condensed Extra Bold" : Return "C:\Windows\Fonts\TCCEB.TTF"
                Case "Tw Cen MT Italic" : Return "C:\Windows\Fonts\TCMI____.TTF"
                Case "Verdana" : Return "C:\Windows\Fonts\verdana.ttf"
                Case "Verdana Bold" : Return "C:\Windows\Fonts\verdanab.ttf"
                Case "Verdana Bold Italic" : Return "C:\Windows\Fonts\verdanaz.ttf"
                Case "Verdana Italic" : Return "C:\Windows\Fonts\verdanai.ttf"
                Case "Viner Hand ITC" : Return "C:\Windows\Fonts\VINERITC.TTF"
                Case "Vivaldi Italic" : Return "C:\Windows\Fonts\VIVALDII.TTF"
                Case "Vladimir Script" : Return "C:\Windows\Fonts\VLADIMIR.TTF"
                Case "Webdings" : Return "C:\Windows\Fonts\webdings.ttf"
                Case "Wide Latin" : Return "C:\Windows\Fonts\LATINWD.TTF"
                Case "Wingdings" : Return "C:\Windows\Fonts\wingding.ttf"
                Case "Wingdings 2" : Return "C:\Windows\Fonts\WINGDNG2.TTF"
                Case "Wingdings 3" : Return "C:\Windows\Fonts\WINGDNG3.TTF"
                Case "YouYuan" : Return "C:\Windows\Fonts\SIMYOU.TTF"
                Case "方正舒体" : Return "C:\Windows\Fonts\FZSTK.TTF"
                Case "方正姚体" : Return "C:\Windows\Fonts\FZYTK.TTF"
                Case "华文彩云" : Return "C:\Windows\Fonts\STCAIYUN.TTF"
                Case "华文仿宋" : Return "C:\Windows\Fonts\STFANGSO.TTF"
                Case "华文行楷" : Return "C:\Windows\Fonts\STXINGKA.TTF"
                Case "华文琥珀" : Return "C:\Windows\Fonts\STHUPO.TTF"
                Case "华文楷体" : Return "C:\Windows\Fonts\STKAITI.TTF"
                Case "华文隶书" : Return "C:\Windows\Fonts\STLITI.TTF"
                Case "华文宋体" : Return "C:\Windows\Fonts\STSONG.TTF"
                Case "华文细黑" : Return "C:\Windows\Fonts\STXIHEI.TTF"
                Case "华文新魏" : Return "C:\Windows\Fonts\STXINWEI.TTF"
                Case "华文中宋" : Return "C:\Windows\Fonts\STZHONGS.TTF"
                Case "隶书" : Return "C:\Windows\Fonts\SIMLI.TTF"
                Case "幼圆" : Return "C:\Windows\Fonts\SIMYOU.TTF"
                Case "微软雅黑" : Return "C:\Windows\Fonts\msyh.ttc,0"
                ' Any name not listed above, including the empty default of the text methods, maps
                ' to SimSun, so every lookup returns a path.
                Case Else : Return "C:\Windows\Fonts\simsun.ttc,0"
            End Select
        Catch ex As Exception
            Return "C:\Windows\Fonts\simsun.ttc,0"
        End Try
    End Function
    ''' <summary>
    ''' Reads lColor as a packed ARGB integer. For &amp;HFF0000 this gives R=255, G=0, B=0, and the
    ''' top byte becomes alpha, which no caller uses.
    ''' </summary>
    Private Function FontColor(ByVal lColor As Integer) As Drawing.Color
        Return Drawing.Color.FromArgb(lColor)
    End Function


    ''' <summary>
    ''' 绘制站点中单文本
    ''' </summary>
    ''' <param name="x">左</param>
    ''' <param name="y">上</param>
    ''' <param name="strValue">文本</param>
    ''' <param name="lAlign">对齐方式</param>
    ''' <param name="lFontSize">字体大小</param>
    ''' <param name="strFont">字体</param>
    ''' <param name="lColor">颜色</param>
    Public Sub AddText(x As Single, y As Single, strValue As String,
                       Optional lAlign As Int32 = 0, Optional lFontSize As Integer = 0,
                       Optional strFont As String = "", Optional lColor As Integer = 0)


        ' Writes a single unwrapped line of text at an absolute position, with its top edge about
        ' y millimetres below the top of the page.
        Dim bPDF As PdfContentByte
        ' A size of 0 means "use the document default" set in the constructor, through FontSize or
        ' through MakeDefFont.
        If lFontSize = 0 Then lFontSize = lDefFontSize

        bPDF = oWriter.DirectContent
        bPDF.BeginText() '开始写入文本

        ' The font is rebuilt from strFont on each call; an empty name ends up as SimSun through
        ' FontNameToPath.
        bPDF.SetFontAndSize(MakeFont(strFont, "Identity-H"), lFontSize)   '设置当前字体
        Dim Color As Drawing.Color = FontColor(lColor)
        ' The colour's channels are passed in blue, green, red order. Tracing &HFF0000: FontColor
        ' gives R=255, G=0, B=0, so the fill becomes (0, 0, 255).
        bPDF.SetRGBColorFill(Color.B, Color.G, Color.R)
        ' The baseline is placed one font size below the requested top. On A4 (841.89 pt tall),
        ' y=10 mm and size 9 put it at 841.89 − 28.35 − 9 = 804.54 pt.
        bPDF.SetTextMatrix(SubCvtMM2Metrix(x), oPDF.PageSize.Height - SubCvtMM2Metrix(y) - lFontSize) '设置当前文本位置
        bPDF.ShowText(strValue)  '输出文本
        bPDF.EndText()
    End Sub
    ''' <summary>
    ''' Draws text wrapped inside a box of width by height millimetres whose top-left corner is at
    ''' (x, y). Lines are broken to fit the width, and text that does not fit within the height is
    ''' not drawn by this call.
    ''' </summary>
    Public Sub AddMultiText(x As Single, y As Single, width As Single, height As Single, strValue As String,
                            Optional lAlign As Int32 = 0, Optional lFontSize As Integer = 0,
                            Optional strFont As String = "", Optional lColor As Integer = 0, Optional lWeight As Integer = 400)

        ' As in AddText, a size of 0 falls back to the document default. The resolved size also
        ' drives the line spacing further down.
        If lFontSize = 0 Then lFontSize = lDefFontSize

        Dim bPDF As PdfContentByte = oWriter.DirectContent
        ' SaveState and the matching RestoreState stop the fill colour and font set here from
        ' carrying over to later drawing on the same content layer.
        bPDF.SaveState()
        Dim Color As Drawing.Color = FontColor(lColor)
        bPDF.SetRGBColorFill(Color.B, Color.G, Color.R)
        ' ColumnText draws with the font carried by the Phrase. This call only sets the canvas
        ' state inside the saved block.
        bPDF.SetFontAndSize(MakeFont(strFont, "Identity-H"), lFontSize)
        '循环打印文本
        Dim ct As New iTextSharp.text.pdf.ColumnText(bPDF)
        Try
            ' lWeight follows the 400 = normal convention: 400 gives style 0 (normal), and any
            ' other value, such as 700, gives style 1 (bold).
            Dim font As New Font(MakeFont(strFont, "Identity-H"), lFontSize, IIf(lWeight = 400, 0, 1))
            Dim Phrase1 As New Phrase(strValue, font)
            ' For this exact caption the line spacing is computed from 12 instead of the requested
            ' size. The glyphs keep the size already fixed in the Phrase's font.
            If strValue = "经营单位" Then
                lFontSize = 12
            End If
            ' The box runs from the page height minus (y + height) mm up to the page height minus
            ' y mm. Leading is the font size plus 2 points, so size 9 gives 11 pt lines.
            ' ColumnText receives lAlign minus the hex constant, so callers pass alignment codes
            ' that already include that offset.
            ct.SetSimpleColumn(Phrase1, SubCvtMM2Metrix(x), oPDF.PageSize.Height - SubCvtMM2Metrix(y) - SubCvtMM2Metrix(height), SubCvtMM2Metrix(x + width), oPDF.PageSize.Height - SubCvtMM2Metrix(y), lFontSize + 2, lAlign - &H2010)
            ' Go lays out as much of the phrase as fits in the column and writes it to the direct
            ' content.
            ct.Go()
        Catch ex As Exception
            ' Layout errors are logged instead of raised, so one bad text box does not stop the
            ' rest of the page from being built.
            G_WriteDebug("PDF-AddMultiText", ex.Message)
        End Try

        ' Runs on both the normal path and the error path, which keeps SaveState and RestoreState
        ' balanced.
        bPDF.RestoreState()
    End Sub
    ''' <summary>
    ''' Draws one line of semi-transparent text, positioned exactly as in AddText, for use as a
    ''' faint overlay.
    ''' </summary>
    Public Sub AddMarkText(x As Single, y As Single, strValue As String,
                           Optional lAlign As Int32 = 0, Optional lFontSize As Integer = 0,
                           Optional strFont As String = "", Optional lColor As Integer = 0)

        Dim bPDF As PdfContentByte
        If lFontSize = 0 Then lFontSize = lDefFontSize

        bPDF = oWriter.DirectContent
        ' The state is saved before the transparency is applied, so the 50% opacity ends at
        ' RestoreState and does not affect later text or graphics.
        bPDF.SaveState()
        bPDF.BeginText() '开始写入文本
        Dim gstate As PdfGState = New PdfGState()
        ' A FillOpacity of 0.5 lets content drawn earlier show through the mark text.
        gstate.FillOpacity = 0.5
        bPDF.SetGState(gstate)
        ' This gray fill is replaced by the RGB fill set a few lines below, so the text ends up
        ' drawn in lColor at half opacity.
        bPDF.SetGrayFill(0.5)

        bPDF.SetFontAndSize(MakeFont(strFont, "Identity-H"), lFontSize)   '设置当前字体
        Dim Color As Drawing.Color = FontColor(lColor)
        bPDF.SetRGBColorFill(Color.B, Color.G, Color.R)

        bPDF.SetTextMatrix(SubCvtMM2Metrix(x), oPDF.PageSize.Height - SubCvtMM2Metrix(y) - lFontSize)  '设置当前文本位置
        bPDF.ShowText(strValue)  '输出文本
        bPDF.EndText()
        ' RestoreState brings back the graphics state, opacity included, that was saved before
        ' BeginText.
        bPDF.RestoreState()
    End Sub
    ''' <summary>
    ''' Strokes a straight line lWid points wide between two millimetre coordinates. The line is
    ''' built on a separate content object and then merged into the layer beneath the direct
    ''' content, so text and tables drawn on the direct content appear on top of it.
    ''' </summary>
    Public Sub AddLine(lWid As Single, from_x As Single, from_y As Single, to_x As Single, to_y As Single, Optional lColor As Integer = 0)
        '保存图层
        Dim contentpdfi As PdfContentByte = New PdfContentByte(oWriter)
        '开始生成线条
        contentpdfi.SaveState()
        '画线
        contentpdfi.SetLineWidth(lWid)
        Dim Color As Drawing.Color = FontColor(lColor)
        contentpdfi.SetRGBColorStroke(Color.B, Color.G, Color.R)
        ' Both ends are converted from millimetres and flipped against the page height, so a
        ' from_y of 0 lies on the top edge of the page.
        contentpdfi.MoveTo(SubCvtMM2Metrix(from_x), oPDF.PageSize.Height - SubCvtMM2Metrix(from_y))
        contentpdfi.LineTo(SubCvtMM2Metrix(to_x), oPDF.PageSize.Height - SubCvtMM2Metrix(to_y))
        contentpdfi.Stroke()
        '恢复图层
        contentpdfi.RestoreState()
        '合并图层
        Dim cb As PdfContentByte = oWriter.DirectContentUnder
        ' Merging into DirectContentUnder attaches the line to the page that is current at this
        ' moment.
        cb.Add(contentpdfi)
    End Sub
    ''' <summary>
    ''' Starts a new page of the given size. oPaper is updated too, so later paging calculations in
    ''' AddGrid use the new height.
    ''' </summary>
    Public Sub AddPage(oPageSize As Object)
        oPaper = oPageSize
        ' The size has to be set before NewPage; iTextSharp applies a changed page size only to
        ' pages begun after the change.
        oPDF.SetPageSize(oPageSize)
        oPDF.NewPage()
        lTotalPage += 1
    End Sub

    ''' <summary>
    ''' 生成当前页
    ''' </summary>
    Public Sub AddPage()
        ' Starts a new page of the size currently in effect and counts it in PageCount.
        Me.oPDF.NewPage()
        lTotalPage += 1
    End Sub

    ''' <summary>
    ''' 添加二维码
    ''' </summary>
    Public Sub AddQRCode(x As Single, y As Single, lSize As Integer, strCode As String)
        ' Encodes strCode as a QR symbol and places it with its top-left corner at (x, y)
        ' millimetres. An empty string draws nothing.
        If strCode.Length = 0 Then Exit Sub
        Dim stream As New MemoryStream()
        ' Level H is the highest error-correction level, so the symbol can still be read with part
        ' of it damaged, at the cost of more modules.
        Dim encoder As New QrEncoder(ErrorCorrectionLevel.H)
        Dim qrCode As Gma.QrCodeNet.Encoding.QrCode = encoder.Encode(strCode)
        ' lSize is the pixel size of one module, and a quiet border two modules wide is added, so
        ' the image grows with both lSize and the length of the data.
        Dim renderer As New GraphicsRenderer(New FixedModuleSize(lSize, QuietZoneModules.Two))
        renderer.WriteToStream(qrCode.Matrix, ImageFormat.Png, stream)

        Dim iTextimage As iTextSharp.text.Image = iTextSharp.text.Image.GetInstance(stream.ToArray())
        ' The image's own height is subtracted so that its top edge, not its bottom edge, sits y
        ' millimetres below the top of the page.
        iTextimage.SetAbsolutePosition(Me.SubCvtMM2Metrix(x), Me.oPDF.PageSize.Height - Me.SubCvtMM2Metrix(y) - iTextimage.Height)
        ' Like the other images, the code is drawn under the direct content, so text written on
        ' the page covers it where they overlap.
        Dim cb As PdfContentByte = oWriter.DirectContentUnder
        cb.AddImage(iTextimage)
    End Sub

    ''' <summary>
    ''' 添加条形码
    ''' </summary>
    ''' <param name="x">横坐标</param>
    ''' <param name="y">纵坐标</param>
    ''' <param name="lWid">宽度</param>
    ''' <param name="lHei">高度</param>
    ''' <param name="bShowCaption">显示文字</param>
    ''' <param name="strCode">数据</param>
    Public Sub AddBarCode(x As Single, y As Single, lWid As Integer, lHei As Integer, bShowCaption As Boolean, strCode As String)
        ' Draws strCode as a Code 128 barcode in a box lWid by lHei millimetres with its top-left
        ' corner at (x, y). An empty code draws nothing.
        If strCode.Length = 0 Then Exit Sub

        Try
            Dim barCode As New BarcodeLib.Barcode
            barCode.BackColor = Drawing.Color.White
            barCode.ForeColor = Drawing.Color.Black
            barCode.IncludeLabel = bShowCaption
            barCode.Alignment = AlignmentPositions.LEFT
            barCode.LabelPosition = LabelPositions.BOTTOMCENTER
            barCode.ImageFormat = System.Drawing.Imaging.ImageFormat.Jpeg
            ' Millimetres are converted to points and used as the pixel size of the barcode
            ' bitmap. For example, 40 mm by 10 mm gives about 113 by 28 pixels.
            barCode.Height = SubCvtMM2Metrix(lHei)
            barCode.Width = SubCvtMM2Metrix(lWid)

            ' Encode renders the bitmap; bShowCaption decides whether the human-readable text is
            ' printed centred below the bars.
            Dim EncodeBarCode As System.Drawing.Image = barCode.Encode(TYPE.CODE128, strCode)
            Dim mstream As New System.IO.MemoryStream()
            ' The bitmap is copied into a memory stream as PNG so iTextSharp can read it as bytes,
            ' and then it is disposed because only the bytes are needed.
            EncodeBarCode.Save(mstream, System.Drawing.Imaging.ImageFormat.Png) '将PNG二进制数据写入内存流
            EncodeBarCode.Dispose()
            Dim iTextimage As iTextSharp.text.Image = iTextSharp.text.Image.GetInstance(mstream.ToArray())
            ' The bottom edge is placed lHei millimetres below y, so the barcode's top-left corner
            ' lands at (x, y).
            iTextimage.SetAbsolutePosition(Me.SubCvtMM2Metrix(x), Me.oPDF.PageSize.Height - Me.SubCvtMM2Metrix(y) - Me.SubCvtMM2Metrix(lHei))
            Dim cb As PdfContentByte = oWriter.DirectContentUnder
            cb.AddImage(iTextimage)
        Catch ex As Exception
            ' Encoding errors, such as characters Code 128 cannot represent, are logged and the
            ' barcode is skipped.
            G_WriteDebug("PDF AddBarCode", ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' 画方体
    ''' </summary>
    Public Sub AddRect(lWid As Single, left As Single, top As Single, width As Single, height As Single)
        '保存图层
        Dim contentpdfi As PdfContentByte = New PdfContentByte(oWriter)
        '开始生成线条
        contentpdfi.SaveState()
        '画矩形
        contentpdfi.SetLineWidth(lWid)
        ' Rectangle takes the lower-left corner plus width and height in points, so the top-left
        ' millimetre corner is converted by subtracting both top and height from the page height.
        contentpdfi.Rectangle(SubCvtMM2Metrix(left), oPDF.PageSize.Height - SubCvtMM2Metrix(top) - SubCvtMM2Metrix(height), SubCvtMM2Metrix(width), SubCvtMM2Metrix(height))
        contentpdfi.Stroke()
        '恢复图层
        contentpdfi.RestoreState()
        '合并图层
        Dim cb As PdfContentByte = oWriter.DirectContentUnder
        ' As with AddLine, the outline goes onto the layer beneath the direct content of the
        ' current page.
        cb.Add(contentpdfi)
    End Sub

    ''' <summary>
    ''' 添加图片到PDF
    ''' </summary>
    ''' <param name="dLeft">左边距</param>
    ''' <param name="dTop">上边距</param>
    ''' <param name="dPercent">缩放比例</param>
    ''' <param name="oPic">图片流</param>
    Public Sub AddPicture(dLeft As Single, dTop As Single, dPercent As Decimal, oPic As System.IO.Stream)
        ' Places an image read from oPic with its top-left corner at (dLeft, dTop) millimetres,
        ' scaled by dPercent.
        Dim image As iTextSharp.text.Image = Nothing
        image = iTextSharp.text.Image.GetInstance(oPic)
        ' The scale is half of dPercent as a percentage. dPercent = 1 draws the picture at 50% of
        ' its natural point size, and dPercent = 2 at 100%.
        image.ScalePercent(CType(dPercent * 50, Single))

        ' Each call appends the scale factor to the debug log.
        G_WriteDebug("dPercent", dPercent)

        ' image.Height is the unscaled height, so multiplying it by dPercent × 0.5 gives the drawn
        ' height. Subtracting it puts the top edge at dTop; a 200 pt image at dPercent 1 has its
        ' bottom edge 100 pt below that point.
        image.SetAbsolutePosition(SubCvtMM2Metrix(dLeft), CType(oPDF.PageSize.Height - SubCvtMM2Metrix(dTop) - image.Height * CType(dPercent, Single) * 0.5, Single))
        Dim cba As PdfContentByte = oWriter.DirectContentUnder
        cba.AddImage(image)
    End Sub

    ''' <summary>
    ''' 在PDF中添加表格；表格超出时，不换页
    ''' </summary>
    ''' <param name="dLeft">左边距</param>
    ''' <param name="dTop">上边距</param>
    ''' <param name="ArrWidth">宽度数组</param>
    ''' <param name="ArrAlign">对齐数组</param>
    ''' <param name="oDataTable">数据表</param>
    ''' <param name="bGridLine">表格线</param>
    Public Sub AddGrid(dLeft As Single, dTop As Single, ArrWidth() As Single, ArrAlign() As Integer, oDataTable As DataTable, bGridLine As Boolean,
                        Optional lDataFontSize As Integer = 0, Optional bHeader As Boolean = False, Optional lHeaderFontSize As Integer = 0)
        ' Writes the whole table in one piece at (dLeft, dTop) millimetres on the current page.
        ' Rows that run past the bottom are not moved to a new page.
        Dim i, j As Int32
        Dim dcColor As BaseColor
        If lDataFontSize = 0 Then lDataFontSize = lDefFontSize
        If lHeaderFontSize = 0 Then lHeaderFontSize = lDefFontSize
        Dim table As New PdfPTable(oDataTable.Columns.Count)
        ' The first row of the table is marked as a header row, whether or not bHeader adds a
        ' caption row.
        table.HeaderRows = 1
        ' With SplitRows off, a row is kept whole instead of being broken partway through its cell
        ' contents.
        table.SplitRows = False
        table.ElementComplete = False
        ' Border 15 means all four sides (top, bottom, left and right) are drawn on each cell; 0
        ' means no cell borders.
        If bGridLine Then table.DefaultCell.Border = 15 Else table.DefaultCell.Border = 0
        For i = 0 To oDataTable.Columns.Count - 1
            ' The caller's width array is converted from millimetres to points in place. Passing
            ' the same array to a second call would therefore scale it twice.
            ArrWidth(i) = ArrWidth(i) * conMatrixToMM
        Next
        table.SetTotalWidth(ArrWidth)
        ' The default cell background is saved before the header loop and restored afterwards, so
        ' any header styling cannot spill onto the data cells.
        dcColor = table.DefaultCell.BackgroundColor

        If bHeader Then
            For i = 0 To oDataTable.Columns.Count - 1
                ' Header captions come from each DataColumn's Caption and are always centred,
                ' whatever ArrAlign says.
                table.DefaultCell.HorizontalAlignment = 1
                table.AddCell(New Phrase(oDataTable.Columns.Item(i).Caption, New Font(oDefFont, lHeaderFontSize)))
            Next
        End If

        table.DefaultCell.BackgroundColor = dcColor
        '输出数据
        For i = 0 To oDataTable.Rows.Count - 1
            For j = 0 To oDataTable.Columns.Count - 1
                ' ArrAlign uses 1 for right and 2 for centre, and any other value means left.
                ' These are mapped to iText's codes, where 2 is right and 1 is centre. Every data
                ' column needs an entry in ArrAlign.
                Select Case ArrAlign(j)
                    Case 1 : table.DefaultCell.HorizontalAlignment = 2
                    Case 2 : table.DefaultCell.HorizontalAlignment = 1
                    Case Else : table.DefaultCell.HorizontalAlignment = 0
                End Select
                table.AddCell(New Phrase(oDataTable.Rows(i).Item(j).ToString, New Font(oDefFont, lDataFontSize)))
            Next
        Next
        table.ElementComplete = True
        ' Column and row ranges 0 to −1 mean "all". The position is the table's top-left corner in
        ' points, with dTop measured down from the top of the page.
        table.WriteSelectedRows(0, -1, 0, -1, dLeft * conMatrixToMM, oPDF.PageSize.Height - dTop * conMatrixToMM, oWriter.DirectContent)
    End Sub

    ''' <summary>
    ''' 在PDF中添加表格，类似网页的表格，自动分页
    ''' </summary>
    ''' <param name="dLeft">左边距</param>
    ''' <param name="dTop">上边距</param>
    ''' <param name="dMarginTop">页眉空间</param>
    ''' <param name="dMarginBtm">页尾空间</param>
    ''' <param name="ArrWidth">宽度数组</param>
    ''' <param name="ArrAlign">对齐数组</param>
    ''' <param name="oDataTable">数据表</param>
    ''' <param name="bGridLine">表格线</param>
    Public Sub AddGrid(dLeft As Single, dTop As Single, dMarginTop As Single, dMarginBtm As Single, ArrWidth() As Single, ArrAlign() As Integer, oDataTable As DataTable, bGridLine As Boolean,
                        Optional lDataFontSize As Integer = 0, Optional bHeader As Boolean = False, Optional bHeaderEveryPage As Boolean = False, Optional lHeaderFontSize As Integer = 0)
        ' The page count restarts at 1 here, so after this call PageCount reports only the pages
        ' used by this table.
        lTotalPage = 1
        If lDataFontSize = 0 Then lDataFontSize = lDefFontSize
        If lHeaderFontSize = 0 Then lHeaderFontSize = lDefFontSize

        ' One height and one page number per data row. For an empty DataTable both arrays are
        ' empty, every loop below is skipped, and only the header (if any) is written.
        Dim ArrHeight(oDataTable.Rows.Count - 1) As Single
        Dim ArrPage(oDataTable.Rows.Count - 1) As Int32
        Dim table As New PdfPTable(oDataTable.Columns.Count)
        table.HeaderRows = 1
        table.SplitRows = False
        table.ElementComplete = False
        If bGridLine Then table.DefaultCell.Border = 15 Else table.DefaultCell.Border = 0
        For i As Int32 = 0 To oDataTable.Columns.Count - 1
            ArrWidth(i) = ArrWidth(i) * conMatrixToMM
        Next
        table.SetTotalWidth(ArrWidth)
        Dim dcColor As BaseColor = table.DefaultCell.BackgroundColor
        ' SubGridMakeHeader sets the default cell background to white; the next line restores the
        ' saved value before the data rows are added.
        If bHeader Then SubGridMakeHeader(table, oDataTable, lHeaderFontSize)
        ' A DataTable with more columns than ArrWidth or ArrAlign has entries causes an index
        ' error, because both arrays are read by column index.
        table.DefaultCell.BackgroundColor = dcColor

        '输出数据
        For i As Int32 = 0 To oDataTable.Rows.Count - 1
            For j = 0 To oDataTable.Columns.Count - 1
                Select Case ArrAlign(j)
                    Case 1 : table.DefaultCell.HorizontalAlignment = 2
                    Case 2 : table.DefaultCell.HorizontalAlignment = 1
                    Case Else : table.DefaultCell.HorizontalAlignment = 0
                End Select
                table.AddCell(New Phrase(oDataTable.Rows(i).Item(j).ToString, New Font(oDefFont, lDataFontSize)))
            Next
        Next
        table.ElementComplete = True

        '获取分页数据
        For i As Int32 = 0 To oDataTable.Rows.Count - 1
            ' Row heights are read after ElementComplete so the layout is final. When a header row
            ' exists it holds index 0, so data row i sits at table row i + 1.
            ArrHeight(i) = SubCvtMetrix2MM(table.GetRowHeight(i + IIf(bHeader, 1, 0)))
        Next

        ' Header height in millimetres, or 0 without a header. It is charged against page 1, and
        ' against later pages only when bHeaderEveryPage is set.
        Dim lHeaderHeight As Single = IIf(bHeader, SubCvtMetrix2MM(table.GetRowHeight(0)), 0)
        ' Usable height on page 1: the paper height minus the table's top offset and the bottom
        ' margin. Later pages measure from dMarginTop instead. For A4 (297 mm) with dTop 50,
        ' dMarginTop 20 and dMarginBtm 20 this gives 227 mm on page 1 and 257 mm on later pages.
        Dim lHight1 As Single = SubCvtMetrix2MM(Me.oPaper.Height) - dTop - dMarginBtm
        Dim lHeight2 As Single = SubCvtMetrix2MM(Me.oPaper.Height) - dMarginTop - dMarginBtm
        Dim lFromPage As Int32 = 1

        ' Rows are placed greedily: each row goes on the current page if the running total still
        ' fits; otherwise a new page starts with that row. With an 8 mm header and 10 mm rows on
        ' the A4 example above, 21 rows fit on page 1 (218 mm), and the 22nd starts page 2.
        Dim lTotal As Single = lHeaderHeight
        For i As Int32 = 0 To oDataTable.Rows.Count - 1
            lTotal += ArrHeight(i)
            If lFromPage = 1 Then
                If lTotal <= lHight1 Then
                    ArrPage(i) = lFromPage
                Else
                    lFromPage += 1
                    ' The total restarts at the overflowing row's own height, plus the header
                    ' height when the header repeats, because that row is the first one on the new
                    ' page.
                    lTotal = ArrHeight(i) + IIf(bHeaderEveryPage, lHeaderHeight, 0)
                    ArrPage(i) = lFromPage
                End If
            Else
                If lTotal <= lHeight2 Then
                    ArrPage(i) = lFromPage
                Else
                    lFromPage += 1
                    lTotal = ArrHeight(i) + IIf(bHeaderEveryPage, lHeaderHeight, 0)
                    ArrPage(i) = lFromPage
                End If
            End If
        Next

        ' Because lTotalPage was just reset to 1, this leaves it equal to the number of pages the
        ' table spans.
        If lFromPage > lTotalPage Then lTotalPage = lFromPage
        ' Page numbers never decrease along ArrPage, so scanning from the end and deleting one
        ' table row per row that belongs to a later page removes exactly those rows. With 30 rows
        ' and 21 on page 1, nine rows are deleted.
        If lFromPage > 1 Then
            For i = ArrPage.Length - 1 To 0 Step -1
                If ArrPage(i) > 1 Then
                    table.DeleteRow(table.Rows.Count - 1)
                Else
                    Exit For
                End If
            Next
        End If

        ' Only the rows assigned to page 1 remain, and they are written at dTop on the current
        ' page.
        table.WriteSelectedRows(0, -1, 0, -1, dLeft * conMatrixToMM, oPDF.PageSize.Height - dTop * conMatrixToMM, oWriter.DirectContent)

        ' A table that fits on one page is complete at this point; no new page is started and
        ' GridNewPage is not raised.
        If lFromPage = 1 Then Exit Sub
        ' Continuation pages start the table at the top margin rather than at dTop.
        Dim dTopb As Single = dMarginTop

        ' The pages created in this loop are not added to lTotalPage one by one; that value was
        ' already set from lFromPage above.
        For xPage As Int32 = 2 To lFromPage
            'tableパラメータ初期化
            Me.oPDF.NewPage()
            ' Since page numbers never decrease, the rows of page xPage are contiguous. The scan
            ' records the first and last of them and stops as soon as it passes that page.
            Dim rowStarted As Int32 = -1
            Dim rowEnded As Int32 = -1
            Dim i As Int32
            For i = 0 To ArrPage.Length - 1
                If ArrPage(i) = xPage Then
                    If rowStarted < 0 Then
                        rowStarted = i
                    Else
                        rowEnded = i
                    End If
                End If
                If ArrPage(i) > xPage Then Exit For
            Next
            ' When a page holds a single row, rowEnded stays −1 and is set to rowStarted, so the
            ' inclusive range covers that one row.
            If rowEnded <= 0 Then rowEnded = rowStarted

            ' The widths are already in points from the scaling earlier in this method, and
            ' SubGridMakeGrid uses them without converting them again. The repeated header is
            ' drawn only when bHeaderEveryPage is set.
            SubGridMakeGrid(dLeft, dTopb, ArrWidth, ArrAlign, oDataTable, rowStarted, rowEnded, bGridLine, lDataFontSize, bHeaderEveryPage, lHeaderFontSize)
            ' Raised after the page's rows are drawn, with the table's page number (2 or higher),
            ' so a handler can add headers, footers or page numbers to that page.
            RaiseEvent GridNewPage(xPage)
        Next
    End Sub

    ''' <summary>
    ''' Finishes the document and sends it to the browser as a PDF. Nothing can be drawn after this,
    ''' because the document is closed.
    ''' </summary>
    Public Sub ExportResponse()
        ' Closing writes the final PDF structures into oMemory; the bytes are only complete after
        ' this call.
        oPDF.Close()
        If Not oPage Is Nothing Then
            oPage.Response.ContentType = "application/pdf"
            ' The file name is URL-encoded as UTF-8 so that non-ASCII names, Chinese included, can
            ' travel in the header.
            If strFileName.Length > 0 Then oPage.Response.AddHeader("Content-Disposition", "attachment;filename=" & HttpUtility.UrlEncode(strFileName, System.Text.Encoding.UTF8))
            Dim arrPdf As Byte() = oMemory.ToArray()
            ' ToArray copies the buffer, and MemoryStream still allows that after the PDF writer
            ' has closed it.
            oPage.Response.OutputStream.Write(arrPdf, 0, arrPdf.Length)
            oPage.Response.OutputStream.Flush()
            oPage.Response.OutputStream.Close()
        End If
    End Sub

    ''' <summary>
    ''' Closes the document and returns the memory buffer holding the PDF. Its contents can be read
    ''' with ToArray even after the writer has closed the stream.
    ''' </summary>
    Public Function ExportStream() As MemoryStream
        oPDF.Close()
        Return oMemory
    End Function

    ''' <summary>
    ''' Closes the document and writes the finished bytes to the given path, replacing any existing
    ''' file. The parameter hides the FileName property's field within this method.
    ''' </summary>
    Public Sub ExportFile(strFileName As String)
        oWriter.Flush()
        ' With CloseStream true, closing the document also closes oMemory; ToArray on the next
        ' line still returns the complete bytes.
        oWriter.CloseStream = True
        oPDF.Close()
        File.WriteAllBytes(strFileName, oMemory.ToArray())
    End Sub

    ''' <summary>
    ''' Appends one timestamped line of the form "caption: text" to a log file in the application
    ''' base directory. The file is opened and closed on every call.
    ''' </summary>
    Public Sub G_WriteDebug(strCaption As String, strDebug As String)
        Dim oStream As StreamWriter
        Dim strPath As String

        ' The file name is joined straight onto the base directory string.
        strPath = System.AppDomain.CurrentDomain.SetupInformation.ApplicationBase.ToString() + "Debug.Sys"
        oStream = New StreamWriter(strPath, True)
        oStream.WriteLine(Format(Now, "yyyy-MM-dd HH:mm:ss") + "**" + strCaption + ": " + strDebug)
        oStream.Close()
    End Sub

    ''' <summary>
    ''' Millimetres to points; 297 mm becomes about 841.89 pt.
    ''' </summary>
    Private Function SubCvtMM2Metrix(lVal As Single) As Single
        Return lVal * conMatrixToMM
    End Function
    ''' <summary>
    ''' Points to millimetres, used by the paging AddGrid to compare row heights with the page
    ''' height in millimetres.
    ''' </summary>
    Private Function SubCvtMetrix2MM(lVal As Single) As Single
        Return lVal / conMatrixToMM
    End Function
    ''' <summary>
    ''' Adds one centred caption cell per column on a white background. Callers restore the default
    ''' cell background afterwards so the data cells do not inherit the white.
    ''' </summary>
    Private Function SubGridMakeHeader(oPDFTable As PdfPTable, oDataTable As DataTable, lHeaderFontSize As Int32) As Boolean
        Dim j As Int32
        Dim i As Int32 = 0
        For j = 0 To oDataTable.Columns.Count - 1
            ' The background is set on the table's default cell, which AddCell copies, so it also
            ' applies to every cell added later until it is changed.
            oPDFTable.DefaultCell.BackgroundColor = BaseColor.WHITE
            oPDFTable.DefaultCell.HorizontalAlignment = 1
            oPDFTable.AddCell(New Phrase(oDataTable.Columns.Item(j).Caption, New Font(oDefFont, lHeaderFontSize)))
        Next
    End Function
    ''' <summary>
    ''' Builds and writes a table holding only rows lRowFrom through lRowTo (both inclusive) of the
    ''' DataTable. The paging AddGrid uses it for each continuation page.
    ''' </summary>
    Private Sub SubGridMakeGrid(dLeft As Single, dTop As Single, ArrWidth() As Single, ArrAlign() As Integer, oDataTable As DataTable, lRowFrom As Int32, lRowTo As Int32, bGridLine As Boolean,
                                    Optional lDataFontSize As Integer = 0, Optional bHeader As Boolean = False, Optional lHeaderFontSize As Integer = 0)
        Dim i, j As Integer
        If lDataFontSize = 0 Then lDataFontSize = lDefFontSize
        If lHeaderFontSize = 0 Then lHeaderFontSize = lDefFontSize

        Dim table As New PdfPTable(oDataTable.Columns.Count)
        table.HeaderRows = 1
        table.SplitRows = False
        table.ElementComplete = False
        If bGridLine Then table.DefaultCell.Border = 15 Else table.DefaultCell.Border = 0
        ' ArrWidth must already be in points; unlike the public AddGrid overloads, this method
        ' does not convert it.
        table.SetTotalWidth(ArrWidth)
        Dim dcColor As BaseColor = table.DefaultCell.BackgroundColor
        If bHeader Then SubGridMakeHeader(table, oDataTable, lHeaderFontSize)
        table.DefaultCell.BackgroundColor = dcColor

        ' The range is inclusive and uses DataTable row indexes, so lRowFrom = lRowTo writes one
        ' row.
        For i = lRowFrom To lRowTo
            For j = 0 To oDataTable.Columns.Count - 1
                Select Case ArrAlign(j)
                    Case 1 : table.DefaultCell.HorizontalAlignment = 2
                    Case 2 : table.DefaultCell.HorizontalAlignment = 1
                    Case Else : table.DefaultCell.HorizontalAlignment = 0
                End Select
                table.AddCell(New Phrase(oDataTable.Rows(i).Item(j).ToString, New Font(oDefFont, lDataFontSize)))
            Next
        Next
        table.ElementComplete = True
        ' The table's top-left corner is placed dTop millimetres below the top of the current
        ' page, which the paging AddGrid has just started.
        table.WriteSelectedRows(0, -1, 0, -1, dLeft * conMatrixToMM, oPDF.PageSize.Height - dTop * conMatrixToMM, oWriter.DirectContent)

    End Sub
    ''' <summary>
    ''' Raised by the paging AddGrid once for each continuation page, with page numbers 2 up to the
    ''' number of pages the table uses.
    ''' </summary>
    Public Event GridNewPage(lPage As Int32)
End Class
