' Receives multipart file uploads for a logged-in page, saves each file under a configured base
' folder with a timestamped, randomised name, and records it in the database against a business
' key from the request. Page_Load reads the request keys into fields and then picks a handler. A
' car bill, order bill or invoice ID sends the files to the matching annex routine. Each annex
' routine fills the shared oFile record per file, collects failures in the shared oRet, and ends
' the response itself. Otherwise the CRM loop stores each file through a CRMPic record whose key
' column is chosen by PicType.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data
Imports CalvoBex
Imports WelraVio
Imports Fennoza.SysScript
Public Class SysAllUploadSvrNew
    Inherits SysPageBase

    Private strFolderBase As String = ""
    Public lOK As Integer = 0
    ''' <summary>
    ''' Upload record shared by all annex routines and reused for every file; each fill starts with
    ''' ClearData(False).
    ''' </summary>
    Private oFile As New AWSvcMain.SvcOrderPic
    ''' <summary>
    ''' Result collector for the annex routines; Page_Load's own loop uses a local of the same name
    ''' instead.
    ''' </summary>
    Private oRet As New SysBaseAjax
    Private lMyOrderBillID As Integer = 0
    Private lMyTrkCarBillID As Integer = 0
    Private strPicDocumentNo As String = ""
    Private lMyOutID1 As Integer = 0
    Private strMainKey As String
    Private lPicType As Integer
    Private strCRMBasetNo As String
    Private lstrKey As Integer
    Private Sub Page_Init(sender As Object, e As System.EventArgs) Handles Me.Init
        m_bCheckLogin = True  '进行登录检查
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim nRet As Integer


        Dim oCRMPic As New SelveLio.CRMPic
        oCRMPic.SetService(G_objService)

        oFile.SetService(G_objService)
        ' Request values are read once into fields here; SB_MyVal turns the ID keys into integers,
        ' and the annex routines read strPicDocumentNo from these fields.
        strMainKey = G_objService.SB_MyTrim(Request("MTKeyNo"))
        lPicType = G_objService.SB_MyVal(Request("PicType"))
        strCRMBasetNo = G_objService.SB_MyTrim(Request("CRMBasetNo"))
        lstrKey = G_objService.SB_MyVal(Request("strKey"))
        lMyOrderBillID = G_objService.SB_MyVal(Request("OrderBillID"))

        lMyTrkCarBillID = G_objService.SB_MyVal(Request("CarBillID"))
        strPicDocumentNo = G_objService.SB_MyTrim(Request("PicDocumentNo"))
        lMyOutID1 = G_objService.SB_MyVal(Request("OutID1"))

        strFolderBase = G_objService.DB_GetSystemValue(10212)

        '传来的应该是CarBillID
        If lMyTrkCarBillID > 0 Then
            ' A car bill takes precedence over an order bill. When both are given, the order ID is
            ' passed so each file is linked to that order and the car bill together; with only the
            ' car bill, its orders are looked up.
            If lMyOrderBillID > 0 Then
                SubTrkCarBillAnnex(lMyTrkCarBillID, lMyOrderBillID)
            Else
                SubTrkCarBillAnnex(lMyTrkCarBillID, 0)
            End If
        Else
            If lMyOrderBillID > 0 Then
                SubOrderBillAnnex(lMyOrderBillID)
            End If
        End If
        '+++++++++++++++++++++++++++++++++++++++++++++
        '++改变TrkCarBill的状态++++++++++++++++++++++
        '+++++++++++++++++++++++++++++++++++++++++++++
        If lMyTrkCarBillID > 0 Then
            G_objService.DB_ExecUpdateSQL("Update TrkCarBill Set CarBillStatus = 100 Where TrkCarBillID=" & lMyTrkCarBillID, False)

        End If
        If lMyOutID1 > 0 Then
            SubFeeInvoiceAnnex(lMyOutID1)
        End If


        strFolderBase = G_objService.DB_GetSystemValue(10212)
        Dim oRet As New SysBaseAjax
        Dim strKey As String = ""
        Dim dt As DataTable = Nothing

        ' CRM path: every posted file gets its own CRMPic row. PicType picks which key column
        ' strMainKey fills (1 CRM base, 2 quotation, 3 agreement, 4 visit); any other value only
        ' sets a note.
        For nIdx As Integer = 0 To Request.Files.Count - 1
            Dim file As HttpPostedFile = Request.Files(nIdx)
            Dim strDocumentNo As String = file.FileName
            ' Example: "ABC-1.jpg" becomes "ABC-1" after the first split and "ABC" after the
            ' second; this text only labels error messages.
            strDocumentNo = strDocumentNo.Split(".")(0)
            strDocumentNo = strDocumentNo.Split("-")(0)


            ' The stored name is the folder prefix "\", a 12-digit timestamp, a two-digit random
            ' tag and the original name, e.g. "\" + timestamp + "_07_ABC-1.jpg"; the tag makes a
            ' clash within the same second less likely.
            Dim strFileName As String = GetFolder(0) & Format(Now(), "yyMMddHHmmss") & GetRandom() & System.IO.Path.GetFileName(file.FileName)

            Dim strSql As String = ""
            Dim strTmp As String
            Dim dt1 As DataTable = Nothing

            ' The file is written to disk before the database save, so a failed SaveToDB still
            ' leaves the file in the folder.
            file.SaveAs(strFolderBase + strFileName)

            oCRMPic.ClearData(False)
            Select Case lPicType
                Case 1
                    oCRMPic.CRMBaseNo = strMainKey
                Case 2
                    oCRMPic.QuotedPriceCode = strMainKey
                Case 3
                    strMainKey = strMainKey
                    ' Agreement numbers arrive URL-encoded and are decoded before use; the update
                    ' below doubles single quotes so the number fits inside the SQL literal.
                    strMainKey = HttpUtility.UrlDecode(strMainKey)
                    oCRMPic.CRMAgreementNo = strMainKey
                    '合同合作状态=2时，为已上传
                    strSql = "update CRMAgreement set ContractStates=2 where ContractStates=1 and CRMAgreementNo='" + If(strMainKey, "").Replace("'", "''") + "'"
                Case 4
                    oCRMPic.Visitcode = strMainKey
                Case Else
                    oCRMPic.PicNote = "异常附件上传信息！"
            End Select
            ' PicDocumentNo is taken from the integer strKey value here, not from the
            ' PicDocumentNo request key that the annex routines use.
            oCRMPic.PicDocumentNo = lstrKey
            oCRMPic.MakingDate = Now()
            oCRMPic.MakingPersonNo = G_objService.LG_GetParaStr(101)

            oCRMPic.PicFileName = file.FileName
            oCRMPic.PicPath = strFileName
            ' Size is stored in whole kilobytes, rounded up: 1500 bytes is 1.46 KB and is stored
            ' as 2, while an empty file stores 0.
            oCRMPic.PicSize = Math.Ceiling(file.ContentLength / 1024)
            If Not oCRMPic.SaveToDB() Then

                strTmp = ""
                ' strTmp is reset for each file, so the message names only the last file that
                ' failed.
                strTmp = "(" & strDocumentNo & ")无此订单号信息！" & vbCrLf & strTmp
                oRet.IsOK = False
                oRet.ErrorMessage = strTmp

            Else
                ' The status update runs only after the record is saved; for PicTypes other than
                ' 3, strSql is still empty at this point.
                G_objService.DB_ExecUpdateSQL(strSql, False)


            End If


        Next


        ' One XML reply covers the whole batch; IsOK is set to false only when a save fails.
        Response.Write(oRet.MakeRetXML())
        Response.End()

    End Sub


    ''' <summary>
    ''' Always returns "\", so files land directly in the base folder. It creates that folder when
    ''' absent and sets lOK to 1; the argument does not change the result.
    ''' </summary>
    Private Function GetFolder(ByVal lParaType As Integer) As String
        Dim dt As DateTime = Now()
        Dim strReturn As String = "\"

        If Not System.IO.Directory.Exists(strFolderBase & strReturn) Then
            System.IO.Directory.CreateDirectory(strFolderBase & strReturn)
        End If

        lOK = 1
        Return strReturn
    End Function

    ''' <summary>
    ''' One Random is shared across requests and locked on each use, since Random instances are not
    ''' thread-safe. Next(0, 99) yields 0 to 98, formatted to two digits, so 5 gives "_05_".
    ''' </summary>
    Private Shared ReadOnly m_oRandom As New Random
    Private Function GetRandom() As String
        Dim nVal As Integer

        SyncLock m_oRandom
            nVal = m_oRandom.Next(0, 99)
        End SyncLock

        Return "_" & Format(nVal, "00") & "_"
    End Function
    ''' <summary>
    ''' Links each posted file to the given order bill through oFile, using the PicDocumentNo from
    ''' the request.
    ''' </summary>
    Public Sub SubOrderBillAnnex(ByVal lOrderBillID As Integer)
        Dim strSql As String = ""
        Dim strTmp As String = ""
        Dim dt As DataTable = Nothing
        For nIdx As Integer = 0 To Request.Files.Count - 1
            Dim file As HttpPostedFile = Request.Files(nIdx)
            Dim strDocumentNo As String = file.FileName
            strDocumentNo = strDocumentNo.Split(".")(0)


            Dim strFileName As String = GetFolder(0) & Format(Now(), "yyMMddHHmmss") & GetRandom() & System.IO.Path.GetFileName(file.FileName)


            file.SaveAs(strFolderBase + strFileName)

            oFile.ClearData(False)
            oFile.MakingDate = Now()
            oFile.MakingPersonNo = G_objService.LG_GetParaStr(101)

            oFile.PicFileName = file.FileName
            oFile.PicPath = strFileName
            oFile.PicSize = Math.Ceiling(file.ContentLength / 1024)
            oFile.PicDocumentNo = strPicDocumentNo
            oFile.OrderBillID = lOrderBillID
            If Not oFile.SaveToDB() Then

                ' Messages accumulate newest first: failures on A and then B put "(B)…" on the
                ' first line and "(A)…" below it.
                strTmp = "(" & strDocumentNo & ")上传失败！" & oFile.ErrorMessage & vbCrLf & strTmp
                oRet.IsOK = False
                oRet.ErrorMessage = strTmp

            End If


        Next


        ' Response.End ends the request here, right after the XML reply is written.
        Response.Write(oRet.MakeRetXML())
        Response.End()


    End Sub

    ''' <summary>
    ''' Saves each file once, then records it against the given order, or against every order tied
    ''' to the car bill when no order ID is passed.
    ''' </summary>
    Public Sub SubTrkCarBillAnnex(ByVal lTrkCarBillID As Integer, Optional ByVal lMyOrderBillID As Integer = 0)
        Dim strSql As String = ""
        Dim strTmp As String = ""
        Dim dt As DataTable = Nothing
        For nIdx As Integer = 0 To Request.Files.Count - 1
            Dim file As HttpPostedFile = Request.Files(nIdx)
            Dim strDocumentNo As String = file.FileName
            strDocumentNo = strDocumentNo.Split(".")(0)


            Dim strFileName As String = GetFolder(0) & Format(Now(), "yyMMddHHmmss") & GetRandom() & System.IO.Path.GetFileName(file.FileName)


            file.SaveAs(strFolderBase + strFileName)


            If lMyOrderBillID > 0 Then
                oFile.ClearData(False)
                oFile.MakingDate = Now()
                oFile.MakingPersonNo = G_objService.LG_GetParaStr(101)

                oFile.PicFileName = file.FileName
                oFile.PicPath = strFileName
                oFile.PicSize = Math.Ceiling(file.ContentLength / 1024)
                oFile.OrderBillID = lMyOrderBillID
                oFile.TrkCarBillID = lTrkCarBillID
                oFile.PicDocumentNo = strPicDocumentNo
                If Not oFile.SaveToDB() Then

                    strTmp = "(" & strDocumentNo & ")上传失败！" & oFile.ErrorMessage & vbCrLf & strTmp
                    oRet.IsOK = False
                    oRet.ErrorMessage = strTmp

                End If
            Else
                strSql = ""
                ' Finds the orders carried by this car bill; one record per order row is written
                ' for the same stored file.
                strSql = strSql & vbCrLf & "Select OrderBillID From TrkTransBill Where TrkCarBillID=" & lTrkCarBillID


                dt = G_objService.DB_ExecSelectSQLTable(strSql, False)
                ' With no TrkTransBill rows, the file stays on disk but gets no record and no
                ' error message.
                If dt.Rows.Count > 0 Then
                    For nJdx As Integer = 0 To dt.Rows.Count - 1

                        oFile.ClearData(False)
                        oFile.MakingDate = Now()
                        oFile.MakingPersonNo = G_objService.LG_GetParaStr(101)

                        oFile.PicFileName = file.FileName
                        oFile.PicPath = strFileName
                        oFile.PicSize = Math.Ceiling(file.ContentLength / 1024)
                        oFile.OrderBillID = G_objService.SB_MyVal(dt.Rows(nJdx)("OrderBillID"))
                        oFile.TrkCarBillID = lTrkCarBillID
                        oFile.PicDocumentNo = strPicDocumentNo
                        If Not oFile.SaveToDB() Then

                            strTmp = "(" & strDocumentNo & ")上传失败！" & oFile.ErrorMessage & vbCrLf & strTmp
                            oRet.IsOK = False
                            oRet.ErrorMessage = strTmp

                        End If

                    Next
                End If
            End If

        Next


        Response.Write(oRet.MakeRetXML())
        Response.End()


    End Sub
    ''' <summary>
    ''' Links each posted file to the invoice ID through OutID1, using the same save, record and
    ''' reply steps as the other annex routines.
    ''' </summary>
    Public Sub SubFeeInvoiceAnnex(ByVal lMyInvoiceID As Integer)
        Dim strSql As String = ""
        Dim strTmp As String = ""
        Dim dt As DataTable = Nothing
        For nIdx As Integer = 0 To Request.Files.Count - 1
            Dim file As HttpPostedFile = Request.Files(nIdx)
            Dim strDocumentNo As String = file.FileName
            strDocumentNo = strDocumentNo.Split(".")(0)


            Dim strFileName As String = GetFolder(0) & Format(Now(), "yyMMddHHmmss") & GetRandom() & System.IO.Path.GetFileName(file.FileName)


            file.SaveAs(strFolderBase + strFileName)

            oFile.ClearData(False)
            oFile.MakingDate = Now()
            oFile.MakingPersonNo = G_objService.LG_GetParaStr(101)

            oFile.PicFileName = file.FileName
            oFile.PicPath = strFileName
            oFile.PicSize = Math.Ceiling(file.ContentLength / 1024)
            oFile.OutID1 = lMyInvoiceID
            oFile.PicDocumentNo = strPicDocumentNo
            If Not oFile.SaveToDB() Then

                strTmp = "(" & strDocumentNo & ")上传失败！" & oFile.ErrorMessage & vbCrLf & strTmp
                oRet.IsOK = False
                oRet.ErrorMessage = strTmp

            End If


        Next


        Response.Write(oRet.MakeRetXML())
        Response.End()

    End Sub



End Class
