Imports Microsoft.VisualBasic
Imports System
Imports System.Web
Imports System.IO.Compression
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Math
Imports System.Web.HttpServerUtility
Imports Newtonsoft.Json
Imports System.Data.OleDb

Imports ADODB
Imports WelraVio

Partial Public Class AnalysisMonthSubGrid
    Inherits WelraVio.SysPageBase
    Public oMonth As New AWSysMonthGrp.SysMonthGrpRun
    ''' <summary>
    ''' These fields hold one SysShpForm layout row as loaded by LoadSharpForm; they start at 0 and
    ''' Nothing and keep those values until a matching row is read.
    ''' </summary>
    Dim lQryIdx, lMstFormIndex As Integer
    Dim lSubFormType, lSubFormIndex As Integer
    Dim strSubSelectSQL As String
    Dim lSubSubFormType, lSubSubFormIndex As Integer
    Dim strSubSubSelectSQL As String

    ''' <summary>
    ''' The constructor attaches Page_Load to the Load event by hand, so that handler runs on every
    ''' request.
    ''' </summary>
    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    ''' <summary>
    ''' Looks up the row whose ShapeFormIndex equals lSharpIdx and copies its query, master-form and
    ''' two levels of sub-form settings into the page fields; it reads only the current row of the
    ''' returned recordset.
    ''' </summary>
    Private Sub LoadSharpForm(ByVal lSharpIdx As Integer)
        Dim myRecordset As Recordset
        Dim strSQL As String
        strSQL = "Select QueryIndex,MstFormIndex,SubFormType,SubFormIndex,SubSelectSQL" & _
            ",SubSubFormType,SubSubFormIndex,SubSubSelectSQL" & _
            " From SysShpForm " & _
            " Where ShapeFormIndex=" & lSharpIdx

        myRecordset = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' On an empty result every field is left untouched, so callers still see the previous or
        ' default values.
        If myRecordset.EOF = False Then
            lQryIdx = G_objService.SB_MyVal(myRecordset.Fields("QueryIndex").Value)
            lMstFormIndex = G_objService.SB_MyVal(myRecordset.Fields("MstFormIndex").Value)
            lSubFormType = G_objService.SB_MyVal(myRecordset.Fields("SubFormType").Value)
            lSubFormIndex = G_objService.SB_MyVal(myRecordset.Fields("SubFormIndex").Value)
            strSubSelectSQL = G_objService.SB_MyTrim(myRecordset.Fields("SubSelectSQL").Value)
            lSubSubFormType = G_objService.SB_MyVal(myRecordset.Fields("SubSubFormType").Value)
            lSubSubFormIndex = G_objService.SB_MyVal(myRecordset.Fields("SubSubFormIndex").Value)
            strSubSubSelectSQL = G_objService.SB_MyTrim(myRecordset.Fields("SubSubSelectSQL").Value)
        End If
    End Sub

End Class
