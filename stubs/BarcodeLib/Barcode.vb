' Stand-in for BarcodeLib: Barcode, TYPE, AlignmentPositions and LabelPositions as ExportPDF (017) calls them; ZXing.Net draws the code.
Imports System.Drawing

Public Enum TYPE
    CODE128
    CODE39
    EAN13
End Enum

Public Enum AlignmentPositions
    CENTER
    LEFT
    RIGHT
End Enum

Public Enum LabelPositions
    TOPLEFT
    TOPCENTER
    TOPRIGHT
    BOTTOMLEFT
    BOTTOMCENTER
    BOTTOMRIGHT
End Enum

Public Class Barcode
    Public Property BackColor As Color = Color.White
    Public Property ForeColor As Color = Color.Black
    Public Property IncludeLabel As Boolean
    Public Property Alignment As AlignmentPositions = AlignmentPositions.CENTER
    Public Property LabelPosition As LabelPositions = LabelPositions.BOTTOMCENTER
    Public Property ImageFormat As Imaging.ImageFormat = Imaging.ImageFormat.Jpeg
    Public Property Width As Integer = 300
    Public Property Height As Integer = 150

    ' The bars fill Width x Height pixels; with IncludeLabel the text is printed under them.
    Public Function Encode(ByVal eType As TYPE, ByVal strData As String) As Image
        Dim arrFormat() As ZXing.BarcodeFormat = {ZXing.BarcodeFormat.CODE_128, ZXing.BarcodeFormat.CODE_39, ZXing.BarcodeFormat.EAN_13}
        Dim oWriter As New ZXing.BarcodeWriter With {.Format = arrFormat(eType)}
        oWriter.Options = New ZXing.Common.EncodingOptions With {.Width = Width, .Height = Height, .Margin = 0, .PureBarcode = Not IncludeLabel}
        oWriter.Renderer = New ZXing.Rendering.BitmapRenderer With {.Foreground = ForeColor, .Background = BackColor}
        Return oWriter.Write(strData)
    End Function
End Class
