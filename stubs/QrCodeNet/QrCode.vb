' Stand-in for Gma.QrCodeNet: QrEncoder, QrCode, GraphicsRenderer and FixedModuleSize as ExportPDF (017) calls them; ZXing.Net encodes.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO

Namespace Gma.QrCodeNet.Encoding
    Public Enum ErrorCorrectionLevel
        L
        M
        Q
        H
    End Enum

    Public Class QrCode
        ''' <summary>
        ''' Gma.QrCodeNet's QrCode.Matrix is its own BitMatrix; here it is ZXing's ByteMatrix,
        ''' holding 1 in each dark module, which GraphicsRenderer tests cell by cell.
        ''' </summary>
        Public Property Matrix As ZXing.QrCode.Internal.ByteMatrix
    End Class

    Public Class QrEncoder
        Private m_Level As ErrorCorrectionLevel

        Public Sub New(ByVal eLevel As ErrorCorrectionLevel)
            m_Level = eLevel
        End Sub

        Public Function Encode(ByVal strContent As String) As QrCode
            Dim arrLevel() As ZXing.QrCode.Internal.ErrorCorrectionLevel = {ZXing.QrCode.Internal.ErrorCorrectionLevel.L, ZXing.QrCode.Internal.ErrorCorrectionLevel.M, ZXing.QrCode.Internal.ErrorCorrectionLevel.Q, ZXing.QrCode.Internal.ErrorCorrectionLevel.H}
            Dim oHints As New Dictionary(Of ZXing.EncodeHintType, Object)
            oHints(ZXing.EncodeHintType.CHARACTER_SET) = "UTF-8"
            Return New QrCode With {.Matrix = ZXing.QrCode.Internal.Encoder.encode(strContent, arrLevel(m_Level), oHints).Matrix}
        End Function
    End Class
End Namespace

Namespace Gma.QrCodeNet.Encoding.Windows.Render
    Public Enum QuietZoneModules
        Zero = 0
        Two = 2
        Four = 4
    End Enum

    Public Class FixedModuleSize
        Public ReadOnly ModuleSize As Integer
        Public ReadOnly QuietZone As QuietZoneModules

        Public Sub New(ByVal lModuleSize As Integer, ByVal eQuietZone As QuietZoneModules)
            ModuleSize = lModuleSize
            QuietZone = eQuietZone
        End Sub
    End Class

    Public Class GraphicsRenderer
        Private m_Size As FixedModuleSize

        ''' <summary>
        ''' The library's GraphicsRenderer can also take dark and light brushes; this one takes only
        ''' the module size and quiet zone and always draws black on white.
        ''' </summary>
        Public Sub New(ByVal oSize As FixedModuleSize)
            m_Size = oSize
        End Sub

        ' Each dark module is drawn as a black square of ModuleSize pixels, inside a white quiet zone.
        Public Sub WriteToStream(ByVal oMatrix As ZXing.QrCode.Internal.ByteMatrix, ByVal oFormat As ImageFormat, ByVal oStream As Stream)
            Dim lSize As Integer = m_Size.ModuleSize
            Dim lQuiet As Integer = m_Size.QuietZone
            Using oBmp As New Bitmap((oMatrix.Width + 2 * lQuiet) * lSize, (oMatrix.Height + 2 * lQuiet) * lSize)
                Using g As Graphics = Graphics.FromImage(oBmp)
                    g.Clear(Color.White)
                    For y As Integer = 0 To oMatrix.Height - 1
                        For x As Integer = 0 To oMatrix.Width - 1
                            If oMatrix(x, y) = 1 Then g.FillRectangle(Brushes.Black, (x + lQuiet) * lSize, (y + lQuiet) * lSize, lSize, lSize)
                        Next
                    Next
                End Using
                oBmp.Save(oStream, oFormat)
            End Using
        End Sub
    End Class
End Namespace
