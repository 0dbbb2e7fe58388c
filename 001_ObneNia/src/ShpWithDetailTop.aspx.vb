' Builds a list page for one shape. Page_Load reads the shape index and an optional query index
' from the query string, and sets the list caption through GetShapeHeader, which also fills
' lCaptionIdx. On the first request the list is left not running. On postback, the query control's
' SQL plus the shape's extra filter is passed to G_GetShapeXML, whose XML fills the list, and a
' detail button is added. The combined filter is also kept Base64-encoded in strParaAttSQL.
Imports ADODB
Imports System.Xml
Partial Public Class ShpWithDetailTop
    Inherits WelraVio.SysPageBase
    Public lCaptionIdx As Integer, lPrtTempletIdx As Integer, strAttSQL As String, lShapeIdx As Integer, strParaAttSQL As String

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub


#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lShapeIdx = G_objService.SB_MyVal(Request.QueryString("ShapeIdx"))
        ' Derived from the shape index, so ShapeIdx 3 gives a template index of 15003.
        lPrtTempletIdx = lShapeIdx + 15000
        Dim lQryIdx As Integer = G_objService.SB_MyVal(Request.QueryString("QryIdx"))
        Dim oXmlDoc As XmlDocument

        If lQryIdx > 0 Then CtlQuery1.QryIdx = lQryIdx
        Ctllistview1.IsSort = True
        ' This runs before the postback check, so lCaptionIdx is set on every request.
        Ctllistview1.CaptionString = GetShapeHeader(lShapeIdx)
        If Me.IsPostBack = False Then
            Ctllistview1.Running = False
        Else
            strAttSQL = CtlQuery1.GetQrySQL()
            ' The shape filter is appended after the query control's SQL, and this combined text
            ' is both encoded and passed to G_GetShapeXML.
            strAttSQL &= modShape.G_GetAyalysisPrvSQL(1, G_objService, lShapeIdx)
            strParaAttSQL = G_objService.SB_Base64Encode(strAttSQL)

            oXmlDoc = New XmlDocument()
            ' SetData is called only when G_GetShapeXML returns True.
            If G_GetShapeXML(G_objService, oXmlDoc, lShapeIdx, False, strAttSQL) Then
                Ctllistview1.SetData(oXmlDoc.InnerXml, True)
            End If

            ' The same caption is fetched twice and joined with a comma; the button calls the
            ' client-side DoOPDetail().
            Ctllistview1.AddBtn("BtnDetail", G_objService.DB_GetFieldCaption(7011039) & "," & G_objService.DB_GetFieldCaption(7011039), "DoOPDetail()", True, 0, False)
        End If
        Ctllistview1.DoNewUpdate = &H2A4
    End Sub
    Private Function GetShapeHeader(lShapeIdx As Integer) As String
        Dim rs As ADODB.Recordset

        rs = G_objService.DB_ExecSelectSQL("Select FormCaption,ShpCaptionIdx From SysShpForm Where ShapeFormIndex=" & lShapeIdx, False)
        ' When no SysShpForm row matches, the caption is empty and lCaptionIdx is -1.
        If rs.EOF = False Then
            GetShapeHeader = G_objService.SB_MyTrim(rs.Fields("FormCaption").Value)
            lCaptionIdx = G_objService.SB_MyVal(rs.Fields("ShpCaptionIdx").Value)
        Else
            GetShapeHeader = ""
            lCaptionIdx = -1
        End If
    End Function
End Class
