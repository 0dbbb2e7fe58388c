Imports Xunit

' On the running site (WEB_URL): two pictures posted to SysAllUploadSvr for an order are stored in the folder of
' db/99_pic_rows.sql and answered IsOK; SvcInMainLstPicView's item template shows them at addresses that answer their
' bytes, and another order's view shows none.
Public Class WebPictureTests
    Private ReadOnly m_oSite As New SiteSession

    <Fact>
    Public Sub UploadedPicturesShowOnTheirOrder()
        Dim lOrder As Integer = 30000 + New Random().Next(9999)
        Dim oBody As New IO.MemoryStream()
        For i As Integer = 1 To 2
            Dim bText() As Byte = Text.Encoding.ASCII.GetBytes("--B30" & vbCrLf & "Content-Disposition: form-data; name=""f" & i & """; filename=""p" & i & ".png""" & vbCrLf &
                "Content-Type: image/png" & vbCrLf & vbCrLf & "PIC" & i & "-" & lOrder & vbCrLf)
            oBody.Write(bText, 0, bText.Length)
        Next
        Dim bEnd() As Byte = Text.Encoding.ASCII.GetBytes("--B30--" & vbCrLf)
        oBody.Write(bEnd, 0, bEnd.Length)
        m_oSite.Login("admin")
        Dim oRet As New Xml.XmlDocument
        oRet.LoadXml(m_oSite.Send("SysAllUploadSvr.aspx?OrderBillID=" & lOrder, Nothing, "", "", oBody.ToArray(), "multipart/form-data; boundary=B30"))
        Assert.Equal("1", oRet.SelectSingleNode("XMLMethodRet/Result").InnerText)    ' IsOK
        Assert.Equal(2, TestDB.Service().DB_ExecSelectSQLTable("Select OrderPicID From SvcOrderPic Where OrderBillID=" & lOrder).Rows.Count)
        Dim oImgs = Text.RegularExpressions.Regex.Matches(m_oSite.Send("SvcInMainLstPicView.aspx?OBLID=" & lOrder), "<img src='([^']+)'")
        Assert.Equal(2, oImgs.Count)
        For i As Integer = 1 To 2
            Assert.Equal("PIC" & i & "-" & lOrder, Text.Encoding.ASCII.GetString(m_oSite.SendBytes(".." & oImgs(i - 1).Groups(1).Value)))
        Next
        Assert.DoesNotContain("<img", m_oSite.Send("SvcInMainLstPicView.aspx?OBLID=" & (lOrder + 10000)))
    End Sub
End Class
