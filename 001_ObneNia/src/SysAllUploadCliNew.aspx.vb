' Two pages work together around file upload. The first page clears the base login flag. It
' rebuilds the recognised request parameters into a query string in the public strPara field,
' keeping numbers above zero and non-empty trimmed text. The second page requires login and saves
' each posted file under a configured base folder with a timestamped, randomised name. It then
' fills one reused SvcOrderPic record from the same parameters and saves it. Page_Load must set
' strFolderBase before GetFolder runs, because both build paths from that field.
Imports System.Web
Imports System.Web.UI

Public Class SysAllUploadCliNew
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Starts empty; each accepted parameter appends "&amp;Name=value", and the last step of Load
    ''' swaps the leading "&amp;" for "?".
    ''' </summary>
    Public strPara As String = ""
    Private Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
        ' Set during Init so the flag is in place before Load runs.
        Me.m_bCheckLogin = False
    End Sub
    Private Sub SysAllUploadCli_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' A numeric parameter is kept only when SB_MyVal gives a value above zero, so zero,
        ' negative or missing values are dropped. The appended text is SB_MyVal's result, not the
        ' raw request value.
        Dim lParaMKey As Integer = G_objService.SB_MyVal(Request("ParaMstKey"))
        If lParaMKey > 0 Then strPara &= "&ParaMstKey=" & lParaMKey
        If G_objService.SB_MyVal(Request("ParaSubKey")) > 0 Then strPara &= "&ParaSubKey=" & G_objService.SB_MyVal(Request("ParaSubKey"))
        If G_objService.SB_MyVal(Request("ExpressID")) > 0 Then strPara &= "&ExpressID=" & G_objService.SB_MyVal(Request("ExpressID"))
        If G_objService.SB_MyVal(Request("ConBillID")) > 0 Then strPara &= "&ConBillID=" & G_objService.SB_MyVal(Request("ConBillID"))
        If G_objService.SB_MyVal(Request("HBillID")) > 0 Then strPara &= "&HBillID=" & G_objService.SB_MyVal(Request("HBillID"))
        If G_objService.SB_MyVal(Request("OrderBillID")) > 0 Then strPara &= "&OrderBillID=" & G_objService.SB_MyVal(Request("OrderBillID"))
        If G_objService.SB_MyVal(Request("CarBillID")) > 0 Then strPara &= "&CarBillID=" & G_objService.SB_MyVal(Request("CarBillID"))
        If G_objService.SB_MyVal(Request("ProcessID")) > 0 Then strPara &= "&ProcessID=" & G_objService.SB_MyVal(Request("ProcessID"))
        If G_objService.SB_MyVal(Request("TruckBillID")) > 0 Then strPara &= "&TruckBillID=" & G_objService.SB_MyVal(Request("TruckBillID"))
        If G_objService.SB_MyVal(Request("InMainID")) > 0 Then strPara &= "&InMainID=" & G_objService.SB_MyVal(Request("InMainID"))
        If G_objService.SB_MyVal(Request("InPreMainID")) > 0 Then strPara &= "&InPreMainID=" & G_objService.SB_MyVal(Request("InPreMainID"))
        If G_objService.SB_MyVal(Request("OutMainID")) > 0 Then strPara &= "&OutMainID=" & G_objService.SB_MyVal(Request("OutMainID"))
        If G_objService.SB_MyVal(Request("OutPreMainID")) > 0 Then strPara &= "&OutPreMainID=" & G_objService.SB_MyVal(Request("OutPreMainID"))
        ' A text parameter is trimmed and kept only when the trimmed result is non-empty.
        If G_objService.SB_MyTrim(Request("MTKeyNo")).Length > 0 Then strPara &= "&MTKeyNo=" & G_objService.SB_MyTrim(Request("MTKeyNo"))
        If G_objService.SB_MyTrim(Request("PicDocumentNo")).Length > 0 Then strPara &= "&PicDocumentNo=" & G_objService.SB_MyTrim(Request("PicDocumentNo"))
        If G_objService.SB_MyVal(Request("PicShowType")) > 0 Then strPara &= "&PicShowType=" & G_objService.SB_MyVal(Request("PicShowType"))
        If G_objService.SB_MyVal(Request("FromType")) > 0 Then strPara &= "&FromType=" & G_objService.SB_MyVal(Request("FromType"))
        If G_objService.SB_MyVal(Request("InnerType")) > 0 Then strPara &= "&InnerType=" & G_objService.SB_MyVal(Request("InnerType"))
        If G_objService.SB_MyVal(Request("OutID1")) > 0 Then strPara &= "&OutID1=" & G_objService.SB_MyVal(Request("OutID1"))
        If G_objService.SB_MyVal(Request("OutID2")) > 0 Then strPara &= "&OutID2=" & G_objService.SB_MyVal(Request("OutID2"))
        If G_objService.SB_MyVal(Request("OutID3")) > 0 Then strPara &= "&OutID3=" & G_objService.SB_MyVal(Request("OutID3"))
        If G_objService.SB_MyVal(Request("OutID4")) > 0 Then strPara &= "&OutID4=" & G_objService.SB_MyVal(Request("OutID4"))
        If G_objService.SB_MyVal(Request("OutID5")) > 0 Then strPara &= "&OutID5=" & G_objService.SB_MyVal(Request("OutID5"))
        If G_objService.SB_MyVal(Request("PicType")) > 0 Then strPara &= "&PicType=" & G_objService.SB_MyVal(Request("PicType"))
        If G_objService.SB_MyVal(Request("strKey")) > 0 Then strPara &= "&strKey=" & G_objService.SB_MyVal(Request("strKey"))
        ' Example: if only ParaMstKey=5 and PicType=2 pass, strPara is "&ParaMstKey=5&PicType=2".
        ' Right then drops the first character, giving "?ParaMstKey=5&PicType=2". With nothing
        ' accepted, strPara stays empty.
        If strPara.Length > 0 Then strPara = "?" & Microsoft.VisualBasic.Right(strPara, strPara.Length - 1)
    End Sub
End Class
Public Class SysAllUploadSvr
    Inherits WelraVio.SysPageBase
    Protected WithEvents form1 As HtmlControls.HtmlForm
    ''' <summary>
    ''' Read in Page_Load and joined to relative paths by plain concatenation, so its value must end
    ''' with a path separator for the joined paths to be right.
    ''' </summary>
    Private strFolderBase As String = ""
    ''' <summary>
    ''' Set to 1 by GetFolder once the target folder exists.
    ''' </summary>
    Public lOK As Integer = 0
    Private Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
        ' Opposite of the first page: this page turns the base login flag on.
        Me.m_bCheckLogin = True
    End Sub
    Private Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' One record object serves every file; ClearData(False) at the top of each pass resets it
        ' before it is refilled.
        Dim objImage As New AWSvcMain.SvcOrderPic
        objImage.SetService(G_objService)
        strFolderBase = G_objService.DB_GetSystemValue(10210)
        ' Shared by every pass, so each save overwrites IsOK and ErrorMessage. Only the last
        ' file's outcome reaches the response, and with no files it is written untouched.
        Dim objJson As New Fennoza.SysScript.SysBaseAjax
        Dim i As Integer = 0
        For i = 0 To Request.Files.Count - 1
            Dim postedFile As HttpPostedFile = Request.Files(i)
            ' Relative name is "0000\", then a yyMMddHHmmss stamp, then "_NN_", then the client
            ' file name. GetFileName strips any client-side directory. The random digits lower the
            ' chance of clashing names within the same second.
            Dim strFile As String = GetFolder(0) & Format(Now(), "yyMMddHHmmss") & GetRandom() & System.IO.Path.GetFileName(postedFile.FileName)
            ' The full path is written to disk, but only the relative strFile is stored in
            ' PicPath. The file stays on disk even if SaveToDB later fails.
            postedFile.SaveAs(strFolderBase & strFile)
            objImage.ClearData(False)
            objImage.MakingDate = Now
            objImage.MakingPersonNo = G_objService.LG_GetParaStr(101)
            objImage.PicFileName = postedFile.FileName
            objImage.PicPath = strFile
            ' Size is in whole kilobytes rounded up: 1500 bytes gives 1.46, and Ceiling makes it
            ' 2. An empty file gives 0.
            objImage.PicSize = Math.Ceiling(postedFile.ContentLength / 1024)

            ' ParaMstKey and ParaSubKey are applied first. A positive HBillID or OrderBillID below
            ' overwrites them, and a CarBillID lookup can overwrite OrderBillID again.
            Dim lParaMKey As Integer = G_objService.SB_MyVal(Request("ParaMstKey"))
            Dim lParaSKey As Integer = G_objService.SB_MyVal(Request("ParaSubKey"))
            If lParaMKey > 0 Then objImage.OrderBillID = lParaMKey
            If lParaSKey > 0 Then objImage.HBillID = lParaSKey

            If G_objService.SB_MyVal(Request("ExpressID")) > 0 Then objImage.B2CExpressID = G_objService.SB_MyVal(Request("ExpressID"))
            If G_objService.SB_MyVal(Request("ConBillID")) > 0 Then objImage.ConBillID = G_objService.SB_MyVal(Request("ConBillID"))

            If G_objService.SB_MyVal(Request("HBillID")) > 0 Then objImage.HBillID = G_objService.SB_MyVal(Request("HBillID"))
            If G_objService.SB_MyVal(Request("OrderBillID")) > 0 Then objImage.OrderBillID = G_objService.SB_MyVal(Request("OrderBillID"))
            If G_objService.SB_MyVal(Request("CarBillID")) > 0 Then
                Dim strSQL As String = ""
                Dim tblTemp As DataTable = Nothing
                ' Reaches the order bill through TrkTransBill rows that link to this car bill.
                strSQL = "select  SvcOrderBill.OrderBillID from TrkCarBill "
                strSQL &= " inner join TrkTransBill On TrkCarBill.TrkCarBillID=TrkTransBill.TrkCarBillID "
                strSQL &= " Inner Join SvcOrderBill On TrkTransBill.OrderBillID=SvcOrderBill.OrderBillID  "
                strSQL &= " where TrkCarBill.TrkCarBillID= " & G_objService.SB_MyVal(Request("CarBillID")) & " "
                tblTemp = G_objService.DB_ExecSelectSQLTable(strSQL, False)
                ' With several matches the first row wins. With none, OrderBillID keeps whatever
                ' earlier parameters set, while TrkCarBillID is still stored.
                If tblTemp.Rows.Count > 0 Then
                    objImage.OrderBillID = tblTemp.Rows(0)("OrderBillID")
                End If
                objImage.TrkCarBillID = G_objService.SB_MyVal(Request("CarBillID"))
            End If
            If G_objService.SB_MyVal(Request("ProcessID")) > 0 Then objImage.TrkProcessID = G_objService.SB_MyVal(Request("ProcessID"))
            If G_objService.SB_MyVal(Request("TruckBillID")) > 0 Then objImage.TrkTruckBillID = G_objService.SB_MyVal(Request("TruckBillID"))
            G_objService.Sys_WriteDebug("InMainID", G_objService.SB_MyVal(Request("InMainID")))
            If G_objService.SB_MyVal(Request("InMainID")) > 0 Then objImage.WMSInMainID = G_objService.SB_MyVal(Request("InMainID"))
            If G_objService.SB_MyVal(Request("InPreMainID")) > 0 Then objImage.WMSInPreMainID = G_objService.SB_MyVal(Request("InPreMainID"))
            If G_objService.SB_MyVal(Request("OutMainID")) > 0 Then objImage.WMSOutMainID = G_objService.SB_MyVal(Request("OutMainID"))
            If G_objService.SB_MyVal(Request("OutPreMainID")) > 0 Then objImage.WMSOutPreMainID = G_objService.SB_MyVal(Request("OutPreMainID"))
            If G_objService.SB_MyTrim(Request("MTKeyNo")).Length > 0 Then
                objImage.MTKeyNo = G_objService.SB_MyTrim(Request("MTKeyNo"))
                ' MTType is read only when MTKeyNo is present, so on its own it is ignored.
                If G_objService.SB_MyVal(Request("MTType")) > 0 Then objImage.MTType = G_objService.SB_MyVal(Request("MTType"))
            End If
            If G_objService.SB_MyTrim(Request("PicDocumentNo")).Length > 0 Then
                objImage.PicDocumentNo = G_objService.SB_MyTrim(Request("PicDocumentNo"))
            Else
                ' An absent or blank PicDocumentNo falls back to system value 10230.
                objImage.PicDocumentNo = G_objService.DB_GetSystemValue(10230)
            End If
            If G_objService.SB_MyVal(Request("PicShowType")) > 0 Then
                objImage.PicShowType = G_objService.SB_MyVal(Request("PicShowType"))
            Else
                ' PicShowType falls back to system value 10231, passed through SB_MyVal so the
                ' stored value is numeric.
                objImage.PicShowType = G_objService.SB_MyVal(G_objService.DB_GetSystemValue(10231))
            End If
            If G_objService.SB_MyVal(Request("FromType")) > 0 Then objImage.PicFromType = G_objService.SB_MyVal(Request("FromType"))
            If G_objService.SB_MyVal(Request("InnerType")) > 0 Then objImage.InnerType = G_objService.SB_MyVal(Request("InnerType"))
            If G_objService.SB_MyVal(Request("OutID1")) > 0 Then objImage.OutID1 = G_objService.SB_MyVal(Request("OutID1"))
            If G_objService.SB_MyVal(Request("OutID2")) > 0 Then objImage.OutID2 = G_objService.SB_MyVal(Request("OutID2"))
            If G_objService.SB_MyVal(Request("OutID3")) > 0 Then objImage.OutID3 = G_objService.SB_MyVal(Request("OutID3"))
            If G_objService.SB_MyVal(Request("OutID4")) > 0 Then objImage.OutID4 = G_objService.SB_MyVal(Request("OutID4"))
            If G_objService.SB_MyVal(Request("OutID5")) > 0 Then objImage.OutID5 = G_objService.SB_MyVal(Request("OutID5"))
            ' SaveToDB's return value decides success. On failure, the record's own ErrorMessage
            ' is passed on to the reply.
            If objImage.SaveToDB() Then
                objJson.IsOK = True
                objJson.ErrorMessage = ""
            Else
                objJson.IsOK = False
                objJson.ErrorMessage = objImage.ErrorMessage
            End If
        Next
        ' Response.End stops all further page processing once the XML is written.
        Response.Write(objJson.MakeRetXML())
        Response.End()
    End Sub
    ''' <summary>
    ''' Formats lParaType as four digits with a trailing backslash. The only caller passes 0, so the
    ''' result is "0000\". The folder is created under strFolderBase if it is missing.
    ''' </summary>
    Private Function GetFolder(lParaType As Integer) As String
        Dim dtmNow As DateTime = Now
        Dim strPath As String = Format(lParaType, "0000") & "\"
        ''then create path if necessary.
        If Not System.IO.Directory.Exists(strFolderBase & strPath) Then
            System.IO.Directory.CreateDirectory(strFolderBase & strPath)
        End If
        lOK = 1
        Return strPath
    End Function
    ''' <summary>
    ''' Shared across requests. Random is not thread-safe, so Next is called only inside SyncLock.
    ''' </summary>
    Private Shared ReadOnly m_oRandom As New Random
    Private Function GetRandom() As String
        Dim lRandom As Integer
        SyncLock m_oRandom
            ' The upper bound is exclusive, giving 0 to 98. For example, 7 is formatted as "_07_".
            lRandom = m_oRandom.Next(0, 99)
        End SyncLock
        Return "_" & Format(lRandom, "00") & "_"
    End Function
End Class
