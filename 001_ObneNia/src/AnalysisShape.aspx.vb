Partial Public Class AnalysisShape
    Inherits WelraVio.SysPageBase
    Public lCaptionIdx As Integer
    Public lPrtTempletIdx As Integer
    Public strAttSQL As String
    Public lShapeIdx As Integer
    Public strParaAttSQL As String
    ''' <summary>
    ''' Set by GetShapeHeader from the TotalCols column; Page_Load tests only whether it is
    ''' non-empty to pick the second SetData argument.
    ''' </summary>
    Dim strTotalCols As String = ""

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        lShapeIdx = G_objService.SB_MyVal(Request.QueryString("ShapeIdx"))
        ' Derived by a fixed offset, e.g. ShapeIdx 12 gives template index 15012.
        lPrtTempletIdx = lShapeIdx + 15000
        '-----------------------------------------------------------------
        Dim lQueryIndex As Integer
        lQueryIndex = G_objService.SB_MyVal(Request.QueryString("QueryIndex"))
        ' A QueryIndex of zero or below leaves the query control's own QryIdx in place.
        If lQueryIndex > 0 Then
            CtlQuery1.QryIdx = lQueryIndex
        End If
        Ctllistview1.IsSort = True
        ' This call must stay before the postback branch, because it also fills strTotalCols,
        ' which that branch reads.
        Ctllistview1.CaptionString = GetShapeHeader(lShapeIdx)

        ' The first request shows an empty grid; the query runs only on postback.
        If IsPostBack = False Then
            Ctllistview1.Running = False
        Else
            strAttSQL = CtlQuery1.GetQrySQL()
            strAttSQL &= G_GetAyalysisPrvSQL(1, G_objService, lShapeIdx)
            strParaAttSQL = G_objService.SB_Base64Encode(strAttSQL)
            Dim myXmlDoc As New Xml.XmlDocument
            ' If the layout XML cannot be built the grid gets no data this request.
            If G_GetShapeXML(G_objService, myXmlDoc, lShapeIdx, True, strAttSQL) = True Then
                If strTotalCols.Length > 0 Then
                    Ctllistview1.SetData(myXmlDoc.InnerXml, True)
                Else
                    Ctllistview1.SetData(myXmlDoc.InnerXml, False)
                End If
            End If
        End If
        Ctllistview1.DoNewUpdate = 676
        ' Client-side script run per row: e.g. a row whose first cell holds "A" gets #FFC0FF, one
        ' with an empty first cell gets white.
        Ctllistview1.ColorFun = "var value = GetCellValue(row, 0);if(value.length>0) return '#FFC0FF'; else return 'white';"
    End Sub
    ''' <summary>
    ''' Returns an empty caption when no row matches, leaving strTotalCols unchanged.
    ''' </summary>
    Private Function GetShapeHeader(ByVal lShapeIdx As Integer) As String
        Dim myRecordset As ADODB.Recordset
        myRecordset = G_objService.DB_ExecSelectSQL("Select FormCaption,TotalCols From SysShpForm Where ShapeFormIndex=" & lShapeIdx, False)
        If myRecordset.EOF = False Then
            GetShapeHeader = G_objService.SB_MyTrim(myRecordset.Fields("FormCaption").Value)
            strTotalCols = G_objService.SB_MyTrim(myRecordset.Fields("TotalCols").Value)
        Else
            GetShapeHeader = ""
        End If
    End Function

End Class
