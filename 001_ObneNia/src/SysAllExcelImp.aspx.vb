' Imports rows from an uploaded Excel file through an ExcelImp object keyed by the page's
' m_lKeyID. Preview loads and validates the file, shows the raw rows plus an error column, and
' keeps the checked DataTable in Session("G_DataTable"). Save then writes that stored table to the
' database and clears it. Optional ParaArr values are passed to the importer on every request.
Imports CalvoBex
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class SysAllExcelImp
    Inherits WelraVio.SysPageBase
    Private oExcelImp As New Fennoza.SysDataImport.ExcelImp
    Public bOK As Boolean = False

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        oExcelImp.SetService(G_objService)
        Dim lKeyId As Integer
        lKeyId = CInt(G_objService.SB_MyVal(Request("MainKey")))

        If Not IsPostBack Then
            Session("G_DataTable") = Nothing
            BtnSave.Visible = False
        End If

        '取Excel插入项目参数Para0~Para?，参数在页面传入，如JobID=233&ProjectID=1234
        Dim strPara As String
        strPara = G_objService.SB_MyTrim(Request.QueryString("ParaArr"))
        If strPara.Length > 0 Then
            SetParaArr(strPara)
        End If
        Ctllistview1.DoNewUpdate = 512
    End Sub


    '预览:按导入模板(MainKey)装载上传的Excel并检查,有效时才可保存
    Private Sub BtnPreview_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPreview.ServerClick
        ' Resetting first means a failed preview cannot leave an older validated table available
        ' to Save.
        Session("G_DataTable") = Nothing
        BtnSave.Visible = False
        If Not oExcelImp.MakeLoadFile(0, m_lKeyID, SelectFile.PostedFile.InputStream) Then
            m_strErrorMsg = oExcelImp.ErrorMessage
            Exit Sub
        End If
        If oExcelImp.MakeCheckValid() Then
            Session("G_DataTable") = oExcelImp.m_oDataEnd
            BtnSave.Visible = True
        Else
            m_strErrorMsg = oExcelImp.ErrorMessage
        End If
        ' The grid shows the initial rows even when validation fails, so the user can read the
        ' error column.
        Ctllistview1.CaptionString = SubMakeHeader()
        Ctllistview1.SetData(oExcelImp.m_oDataInit, False)
    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        Dim oDT As DataTable
        oDT = CType(Session("G_DataTable"), DataTable)
        If oDT Is Nothing Then
            m_strErrorMsg = "请先选择文件并成功预览数据后再操作!"
            Exit Sub
        End If
        If Not oExcelImp.MakeSaveToDB(m_lKeyID, oDT) Then
            m_strErrorMsg = oExcelImp.ErrorMessage
            Exit Sub
        Else
            m_strErrorMsg = oExcelImp.ErrorMessage
            bOK = True
            ' Clearing the session table after a successful save stops the same rows being saved
            ' twice.
            Session("G_DataTable") = Nothing
        End If
    End Sub

    Private Function SubMakeHeader() As String
        Dim strHeader As String = ""
        If oExcelImp.m_oDataHeader.Rows.Count > 0 Then
            ' The loop stops at Columns.Count - 2, so the last header column gets no caption. With
            ' header values A, B and C the result is A[1700/0],B[1700/0] followed by the error
            ' column.
            For i As Integer = 0 To oExcelImp.m_oDataHeader.Columns.Count - 2
                strHeader &= oExcelImp.m_oDataHeader.Rows(0).Item(i) & "[1700/0],"
            Next
        End If
        strHeader &= "数据错误提示[3000/0]"

        If strHeader.EndsWith(",") Then strHeader = Left(strHeader, strHeader.Length - 1)
        Return strHeader
    End Function

    Private Sub SetParaArr(strParaArr As String)
        Dim strOnePara As String
        If strParaArr.Length > 0 Then
            strParaArr = System.Web.HttpUtility.UrlDecode(G_objService.SB_Base64Decode(strParaArr))
            ' The value is Base64-decoded, then URL-decoded, then split on commas, and item i
            ' (1-based) goes to EDIPara(i - 1). For x,,z this sets EDIPara(0)=x and EDIPara(2)=z,
            ' and the empty item leaves EDIPara(1) unchanged.
            For i As Integer = 1 To G_objService.SB_SeperateGetCount(strParaArr, ",")
                strOnePara = G_objService.SB_SeperateGetItem(strParaArr, i, ",")
                If strOnePara.Length > 0 Then
                    oExcelImp.EDIPara(i - 1) = strOnePara
                End If
            Next
        End If
    End Sub
End Class
