' Shows one shape form's data in CtlListViewMy1. Page_Load decodes the Base64 AttSQL filter from
' the query string and takes its column captions from GetShapeHeader. It loads the XML from
' G_GetShapeXML into the list only when that call succeeds.
Imports System.Xml
Imports ADODB

Public Class ShpDetail
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' Shape index offset by 3000, e.g. ShapeIdx 12 gives 3012.
    ''' </summary>
    Public lPrtTempletIdx As Integer

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '不要删除或移动下面的代码行。  请勿使用代码编辑器修改它。
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        Dim strAttSQL As String = Me.G_objService.SB_Base64Decode(Me.G_objService.SB_MyTrim(Me.Request.QueryString.Item("AttSQL")))
        Dim lShapeIdx As Integer = CInt(Me.G_objService.SB_MyVal(Request.QueryString.Item("ShapeIdx")))
        Dim xmlTmp As New XmlDocument

        lPrtTempletIdx = lShapeIdx + 3000
        CtlListViewMy1.CaptionString = GetShapeHeader(lShapeIdx)
        ' When G_GetShapeXML returns False, SetData is skipped and the list keeps only its
        ' caption.
        If G_GetShapeXML(Me.G_objService, xmlTmp, lShapeIdx, True, strAttSQL) Then CtlListViewMy1.SetData(xmlTmp.InnerXml, True)
        CtlListViewMy1.DoNewUpdate = 640
    End Sub

    Private Function GetShapeHeader(ByVal lShapeIdx As Integer) As String
        Dim strText As String
        Dim rsTmp As Recordset

        rsTmp = Me.G_objService.DB_ExecSelectSQL("Select FormCaption From SysShpForm Where ShapeFormIndex=" & lShapeIdx, False)
        If Not rsTmp.EOF Then
            strText = Me.G_objService.SB_MyTrim(rsTmp.Fields.Item("FormCaption").Value)
            ' Inserts a Count caption after item 1 of the comma list and keeps the rest unchanged,
            ' e.g. if item 1 of Name,Amt,Qty is Name, the remainder is ,Amt,Qty and the result is
            ' Name,Count,Amt,Qty.
            strText = Me.G_objService.SB_SeperateGetItem(strText, 1, ",") & ",Count" & Microsoft.VisualBasic.Right(strText, Microsoft.VisualBasic.Len(strText) - Microsoft.VisualBasic.Len(Me.G_objService.SB_SeperateGetItem(strText, 1, ",")))
            Return strText
        Else
            Return ""
        End If
    End Function
End Class
