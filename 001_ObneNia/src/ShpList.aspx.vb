' Lists a shape form's data filtered through a query control. On the first request the list is
' shown without running. On postback, CtlQuery1's SQL plus the fragment from G_GetAyalysisPrvSQL
' becomes strAttSQL, which is also stored Base64-encoded and is passed to G_GetShapeXML to fill
' Ctllistview1. GetShapeHeader runs before the data step because, besides returning the caption,
' it sets lCaptionIdx and strTotalCols.
Imports System.Xml
Imports ADODB

Public Class ShpList

    Inherits WelraVio.SysPageBase

    Public lCaptionIdx As Integer
    Public lPrtTempletIdx As Integer
    ''' <summary>
    ''' Set by GetShapeHeader; a non-empty value makes SetData receive True as its second argument.
    ''' </summary>
    Private strTotalCols As String = ""
    Public strAttSQL As String
    Public lShapeIdx As Integer
    Public strParaAttSQL As String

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
        Dim xmlTmp As XmlDocument
        Dim lQryIdx As Integer

        lShapeIdx = CInt(Me.G_objService.SB_MyVal(Request.QueryString.Item("ShapeIdx")))
        ' Offset index, e.g. ShapeIdx 7 gives 15007.
        lPrtTempletIdx = lShapeIdx + 15000

        lQryIdx = CInt(Me.G_objService.SB_MyVal(Request.QueryString.Item("QryIdx")))
        ' A QryIdx of zero or less leaves CtlQuery1's own QryIdx in place.
        If lQryIdx > 0 Then CtlQuery1.QryIdx = lQryIdx

        Ctllistview1.IsSort = True
        Ctllistview1.CaptionString = Me.GetShapeHeader(lShapeIdx)
        ' The first request only renders the empty list and query form; data is fetched on
        ' postback.
        If Me.IsPostBack = False Then
            Ctllistview1.Running = False
        Else
            strAttSQL = CtlQuery1.GetQrySQL
            strAttSQL = strAttSQL & G_GetAyalysisPrvSQL(1, Me.G_objService, lShapeIdx)
            ' The full filter is kept Base64-encoded in the public strParaAttSQL.
            strParaAttSQL = Me.G_objService.SB_Base64Encode(strAttSQL)

            xmlTmp = New XmlDocument()
            If G_GetShapeXML(Me.G_objService, xmlTmp, lShapeIdx, False, strAttSQL) Then
                If strTotalCols.Length > 0 Then
                    Ctllistview1.SetData(xmlTmp.InnerXml, True)
                Else
                    Ctllistview1.SetData(xmlTmp.InnerXml, False)
                End If
            End If

            Me.Ctllistview1.AddBtn("BtnDetail", Me.G_objService.DB_GetFieldCaption(7011039) & "," & Me.G_objService.DB_GetFieldCaption(7011039), "DoOPDetail()", True, 0, False)
        End If
        Ctllistview1.DoNewUpdate = 676

    End Sub

    Private Function GetShapeHeader(ByVal lShapeIdx As Integer) As String
        Dim strText As String
        Dim rsTmp As Recordset

        rsTmp = Me.G_objService.DB_ExecSelectSQL("Select FormCaption,ShpCaptionIdx,TotalCols From SysShpForm Where ShapeFormIndex=" & lShapeIdx, False)
        If Not rsTmp.EOF Then
            strText = Me.G_objService.SB_MyTrim(rsTmp.Fields.Item("FormCaption").Value)
            lCaptionIdx = CInt(Me.G_objService.SB_MyVal(rsTmp.Fields.Item("ShpCaptionIdx").Value))
            strTotalCols = Me.G_objService.SB_MyTrim(rsTmp.Fields.Item("TotalCols").Value)
            Return strText
        Else
            ' With no matching row, lCaptionIdx becomes -1 and strTotalCols stays empty, so
            ' SetData would get False.
            lCaptionIdx = -1
            Return ""
        End If
    End Function

End Class
