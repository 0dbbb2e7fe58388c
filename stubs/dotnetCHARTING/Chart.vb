' Stand-in for dotnetCHARTING: the Chart web control, drawing its series as a plain bar or pie PNG with System.Drawing.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class Chart
    Inherits WebControl

    ''' <summary>
    ''' The stub never reads ImageFormat: DrawPng always encodes PNG and the src is built as a PNG
    ''' data URL or .png file, whereas dotnetCHARTING writes the chart image in the format this
    ''' property names.
    ''' </summary>
    Public Property ImageFormat As ImageFormat = ImageFormat.Png
    ''' <summary>Folder (relative to the page) that the drawn image is written to; empty: the image goes inline in the page.</summary>
    Public Property TempDirectory As String = ""
    Public Property Type As ChartType
    Public ReadOnly Property Series As New Series
    Public ReadOnly Property DefaultSeries As New Series
    Public ReadOnly Property SeriesCollection As New SeriesCollection
    Public Property ShadingEffect As Boolean
    ''' <summary>The plain stand-in draws flat only.</summary>
    Public Property Use3D As Boolean
    Public Property PieLabelMode As PieLabelMode

    Private Shared ReadOnly s_aPalette As Color() = {Color.SteelBlue, Color.Orange, Color.SeaGreen, Color.Crimson, Color.MediumPurple, Color.Goldenrod}

    Protected Overrides ReadOnly Property TagKey As HtmlTextWriterTag
        Get
            Return HtmlTextWriterTag.Img
        End Get
    End Property

    Protected Overrides Sub AddAttributesToRender(ByVal writer As HtmlTextWriter)
        MyBase.AddAttributesToRender(writer)
        Dim bytPng As Byte() = DrawPng()
        Dim strSrc As String
        If TempDirectory = "" Then
            strSrc = "data:image/png;base64," & Convert.ToBase64String(bytPng)
        Else
            ' The same figure gives the same file name, so redrawing does not pile up files.
            Dim strName As String = BitConverter.ToString(Security.Cryptography.MD5.Create().ComputeHash(bytPng)).Replace("-", "") & ".png"
            Dim strDir As String = Page.MapPath(TempDirectory)
            Directory.CreateDirectory(strDir)
            File.WriteAllBytes(Path.Combine(strDir, strName), bytPng)
            strSrc = ResolveUrl(TempDirectory.TrimEnd("/"c) & "/" & strName)
        End If
        writer.AddAttribute(HtmlTextWriterAttribute.Src, strSrc)
        writer.AddAttribute(HtmlTextWriterAttribute.Alt, String.Join(" ", SeriesCollection.Select(Function(s) s.Name)))
    End Sub

    ''' <summary>Draws every series of SeriesCollection: pies where the chart or the series type says so, bars otherwise.</summary>
    Public Function DrawPng() As Byte()
        Dim lW As Integer = If(Width.IsEmpty, 400, CInt(Width.Value))
        Dim lH As Integer = If(Height.IsEmpty, 300, CInt(Height.Value))
        Using bmp As New Bitmap(lW, lH), g As Graphics = Graphics.FromImage(bmp), oFont As New Font(FontFamily.GenericSansSerif, 9)
            g.SmoothingMode = SmoothingMode.AntiAlias
            g.Clear(Color.White)
            Dim lCount As Integer = Math.Max(1, SeriesCollection.Count)
            For i As Integer = 0 To SeriesCollection.Count - 1
                Dim oSer As Series = SeriesCollection(i)
                Dim rArea As New Rectangle(i * lW \ lCount, 0, lW \ lCount, lH)
                g.DrawString(oSer.Name, oFont, Brushes.Black, rArea.X + 4, 4)
                rArea = New Rectangle(rArea.X + 4, 24, rArea.Width - 8, lH - 28)
                Dim eType As SeriesType = If(oSer.TypeSet, oSer.Type, DefaultSeries.Type)
                If Type = ChartType.Pies OrElse eType = SeriesType.Pie OrElse eType = SeriesType.Pies Then
                    DrawPie(g, oFont, oSer, rArea)
                Else
                    DrawBars(g, oFont, oSer, rArea)
                End If
            Next
            Using ms As New MemoryStream()
                bmp.Save(ms, Imaging.ImageFormat.Png)
                Return ms.ToArray()
            End Using
        End Using
    End Function

    Private Function ElementBrush(ByVal oSer As Series, ByVal oElem As Element, ByVal lIndex As Integer, ByVal rect As Rectangle) As Brush
        Dim c As Color = If(Not oElem.Color.IsEmpty, oElem.Color, If(Not oSer.DefaultElement.Color.IsEmpty, oSer.DefaultElement.Color, s_aPalette(lIndex Mod s_aPalette.Length)))
        Dim lTransp As Integer = If(oElem.Transparency <> 0, oElem.Transparency, If(oSer.DefaultElement.Transparency <> 0, oSer.DefaultElement.Transparency, DefaultSeries.DefaultElement.Transparency))
        c = Color.FromArgb(255 * (100 - Math.Min(100, Math.Max(0, lTransp))) \ 100, c)
        If ShadingEffect AndAlso rect.Width > 0 AndAlso rect.Height > 0 Then
            Return New LinearGradientBrush(rect, Color.FromArgb(c.A, (c.R + 255) \ 2, (c.G + 255) \ 2, (c.B + 255) \ 2), c, LinearGradientMode.Vertical)
        End If
        Return New SolidBrush(c)
    End Function

    Private Function ShowValue(ByVal oSer As Series, ByVal oElem As Element) As Boolean
        Return oElem.ShowValue OrElse oSer.DefaultElement.ShowValue OrElse DefaultSeries.DefaultElement.ShowValue
    End Function

    Private Sub DrawPie(ByVal g As Graphics, ByVal oFont As Font, ByVal oSer As Series, ByVal rArea As Rectangle)
        Dim dTotal As Double = oSer.Elements.Sum(Function(e) Math.Max(0, e.YValue))
        Dim lSize As Integer = Math.Max(1, Math.Min(rArea.Height, rArea.Width \ 2))
        Dim rPie As New Rectangle(rArea.X, rArea.Y, lSize, lSize)
        Dim sStart As Single = -90
        g.DrawEllipse(Pens.Gray, rPie)
        For i As Integer = 0 To oSer.Elements.Count - 1
            Dim oElem As Element = oSer.Elements(i)
            Dim sSweep As Single = If(dTotal > 0, CSng(360 * Math.Max(0, oElem.YValue) / dTotal), 0)
            Using br As Brush = ElementBrush(oSer, oElem, i, rPie)
                If sSweep > 0 Then g.FillPie(br, rPie, sStart, sSweep)
                ' Legend beside the pie: colour, name and the value or its share.
                Dim lY As Integer = rArea.Y + i * 16
                g.FillRectangle(br, rPie.Right + 10, lY + 2, 10, 10)
                Dim strText As String = oElem.Name
                If ShowValue(oSer, oElem) Then
                    strText &= "  " & If(PieLabelMode = PieLabelMode.YPercent, If(dTotal > 0, Math.Round(100 * oElem.YValue / dTotal, 1), 0) & "%", oElem.YValue.ToString())
                End If
                g.DrawString(strText, oFont, Brushes.Black, rPie.Right + 24, lY)
            End Using
            sStart += sSweep
        Next
    End Sub

    Private Sub DrawBars(ByVal g As Graphics, ByVal oFont As Font, ByVal oSer As Series, ByVal rArea As Rectangle)
        Dim rPlot As New Rectangle(rArea.X + 30, rArea.Y + 14, rArea.Width - 34, rArea.Height - 34)
        Dim dMax As Double = Math.Max(1, oSer.Elements.Select(Function(e) e.YValue).DefaultIfEmpty(0).Max())
        g.DrawLine(Pens.Gray, rPlot.Left, rPlot.Top, rPlot.Left, rPlot.Bottom)
        g.DrawLine(Pens.Gray, rPlot.Left, rPlot.Bottom, rPlot.Right, rPlot.Bottom)
        g.DrawString(dMax.ToString(), oFont, Brushes.Gray, rArea.X, rPlot.Top - 6)
        Dim lN As Integer = Math.Max(1, oSer.Elements.Count)
        Dim lSlot As Integer = rPlot.Width \ lN
        For i As Integer = 0 To oSer.Elements.Count - 1
            Dim oElem As Element = oSer.Elements(i)
            Dim lBarH As Integer = CInt(rPlot.Height * Math.Max(0, oElem.YValue) / dMax)
            Dim rBar As New Rectangle(rPlot.Left + i * lSlot + lSlot \ 5, rPlot.Bottom - lBarH, Math.Max(1, lSlot * 3 \ 5), lBarH)
            Using br As Brush = ElementBrush(oSer, oElem, i, rBar)
                If lBarH > 0 Then g.FillRectangle(br, rBar)
            End Using
            If ShowValue(oSer, oElem) Then g.DrawString(oElem.YValue.ToString(), oFont, Brushes.Black, rBar.X, rBar.Y - 14)
            g.DrawString(oElem.Name, oFont, Brushes.Black, New RectangleF(rPlot.Left + i * lSlot, rPlot.Bottom + 2, lSlot, 18))
        Next
    End Sub
End Class
