' Lists the image records attached to one CRM entity and binds them to a data list for display.
' Page_Load reads the entity type and keys from the request. It chooses the CRMPic column to
' filter on and runs a single-parameter OleDb query limited to common image file extensions.
' GetPosition is public so the bound list can turn each stored relative path into a full address,
' choosing the base location by the record's source type.
Imports System.Data
Imports System.Data.OleDb
Public Class SvcInMainLstPicViewNew
    Inherits WelraVio.SysPageBase
    Public lPicType As Integer
    Public strCRMBaseNo As String
    Public strCRMAgreementNo As String
    Public strQuotedPriceCode As String
    Public strVisitcode As String
    Public strMainKey As String

    Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
        ' Set during Init so the flag is already in place before Load runs on this page.
        Me.m_bCheckLogin = False
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sCriteriaList As String = ""
        ' PicType selects which key column filters the pictures: 1 base, 2 quoted price, 3
        ' agreement, 4 visit.
        lPicType = CInt(G_objService.SB_MyVal(Request("PicType")))
        strCRMBaseNo = G_objService.SB_MyTrim(Request("CRMBaseNo"))
        strQuotedPriceCode = G_objService.SB_MyTrim(Request("QuotedPriceCode"))
        strCRMAgreementNo = G_objService.SB_MyTrim(Request("CRMAgreement"))
        strVisitcode = G_objService.SB_MyTrim(Request("Visitcode"))
        strMainKey = G_objService.SB_MyTrim(Request("Mainkey"))
        If (lPicType = 1) Then
            sCriteriaList = "CRMPic.CRMBaseNo=?"
        ElseIf (lPicType = 2) Then
            sCriteriaList = "CRMPic.QuotedPriceCode=?"
        ElseIf (lPicType = 3) Then
            sCriteriaList = "CRMPic.CRMAgreementNo=?"
        ElseIf (lPicType = 4) Then
            sCriteriaList = "CRMPic.Visitcode=?"
        End If


        Dim dt As New DataTable
        Dim strQuery As String
        ' The criteria supply the single '?' placeholder; the extension filter is appended to
        ' every query.
        strQuery = "Select * from CRMPic where  " & sCriteriaList & "   and (PicFileName like '%.gif' or PicFileName like '%.bmp' or PicFileName like '%.jpeg' or PicFileName like '%.psd'or PicFileName like '%.jpg' or PicFileName like '%.png'  )"
        Dim strAccessDBstring As String
        strAccessDBstring = G_objService.Sys_ConnString(0)
        Dim myconnain As New OleDbConnection(strAccessDBstring)
        Try
            myconnain.Open()
        Catch ex As Exception

        End Try
        Dim cmd As New OleDbCommand
        cmd.Connection = myconnain
        cmd.CommandType = CommandType.Text
        cmd.CommandText = strQuery
        If sCriteriaList <> "" Then
            ' Choose is 1-based, so PicType 3 picks strCRMAgreementNo; if that value is empty, the
            ' generic Mainkey request value is used instead.
            Dim strKeyValue As String = CStr(Choose(lPicType, strCRMBaseNo, strQuotedPriceCode, strCRMAgreementNo, strVisitcode))
            If strKeyValue = "" Then strKeyValue = strMainKey
            ' OleDb binds parameters by position, so the name given here is not matched against
            ' the query text; If(...) turns Nothing into an empty string.
            cmd.Parameters.AddWithValue("@MainKey", If(strKeyValue, ""))
        End If
        Dim myAdapters As New OleDbDataAdapter
        myAdapters.SelectCommand = cmd

        Dim myData As New DataSet
        Try
            ' The same query fills two tables in the DataSet, named PicPath and PicFromType, so
            ' the two tables hold identical rows.
            myAdapters.Fill(myData, "PicPath")
            myAdapters.Fill(myData, "PicFromType")
        Finally
            ' The Finally closes the connection whether or not either Fill throws.
            myconnain.Close()
        End Try
        Me.DataList1.DataSource = myData
        Me.DataList1.DataBind()
    End Sub
  
    Public Function GetPosition(path As String) As String
        ' Backslashes become forward slashes, so "img\a.jpg" is appended to the system base value
        ' as "img/a.jpg".
        path = Replace(path, "\", "/")
        Dim ret As String = G_objService.DB_GetSystemValue(10209) & path
        Return ret
    End Function
    Public Function GetPosition(path As String, ByVal PicFromType As Integer) As String
        path = Replace(path, "\", "/")
        Dim ret As String
        ' Only source type 3 uses the alternate base value; every other type, including 0, uses
        ' the same base as the one-argument overload.
        If (PicFromType = 3) Then
            ret = G_objService.DB_GetSystemValue(10214) & path
        Else
            ret = G_objService.DB_GetSystemValue(10209) & path
        End If
        Return ret
    End Function

End Class
