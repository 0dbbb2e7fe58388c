' Uses the Type request value, matched without regard to case, to choose a pair of query pages (an
' input form and a result page) and a page title. A missing Type counts as empty. An empty or
' unknown Type leaves both URL fields unset and the title unchanged.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Fennoza.AWWeiXin

Partial Public Class WeiXinApp_QueryFrameUI
    Inherits System.Web.UI.Page
    Protected strOpenID As String
    Protected strType As String = ""
    Protected strUrlQueryUI As String
    Protected strUrlQueryResult As String


    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        strOpenID = Request("OpenID")

        Dim ck As HttpCookie = Request.Cookies("SyriTec")

        strType = Request("Type")
        ' Request gives Nothing when Type is absent, and defaulting to an empty string keeps
        ' ToLower from throwing.
        If strType Is Nothing Then strType = ""

        ' Lower-casing makes Type=InMain and Type=inmain select the same pair, so each Case label
        ' must be written in lower case.
        Select Case strType.ToLower
            Case "price"
                strUrlQueryUI = "QueryPriceUI.aspx"
                strUrlQueryResult = "QueryPriceResult.aspx"

                Me.Title = "空运销售价查询"

            Case "airpri"
                strUrlQueryUI = "QueryAirPriUI.aspx"
                strUrlQueryResult = "QueryAirPriResult.aspx"

                Me.Title = "空运TACT运费查询"

            Case "inmain"
                strUrlQueryUI = "QueryInMainUI.aspx"
                strUrlQueryResult = "QueryInMainResult.aspx"

                Me.Title = "空运进仓信息查询"

            Case "airfee"
                strUrlQueryUI = "QueryAirFeeUI.aspx"
                strUrlQueryResult = "QueryAirFeeResult.aspx"

                Me.Title = "空运燃油战险杂费明细查询"

            Case "schedulevoy"
                strUrlQueryUI = "QueryScheduleVoyUI.aspx"
                strUrlQueryResult = "QueryScheduleVoyResult.aspx"

                Me.Title = "航班明细查询"

            Case "follow"
                strUrlQueryUI = "QueryFollowUI.aspx"
                strUrlQueryResult = "QueryFollowResult.aspx"

                Me.Title = "货物跟踪查询"

            ' Sets the same title as "follow" but points to a different pair of pages.
            Case "status"
                strUrlQueryUI = "QueryStatusUI.aspx"
                strUrlQueryResult = "QueryStatusResult.aspx"

                Me.Title = "货物跟踪查询"


            Case "inmainpic"
                strUrlQueryUI = "QueryInMainPicUI.aspx"
                strUrlQueryResult = "QueryInMainPicResult.aspx"

                Me.Title = "随货照片查询"

            Case "tmstrace"
                strUrlQueryUI = "QueryTMSOrderBillUI.aspx"
                strUrlQueryResult = "QueryTMSOrderBillResult.aspx"

                Me.Title = "客户订单查询"

            ' With no match, strUrlQueryUI and strUrlQueryResult stay Nothing and the title is not
            ' set.
            Case Else

        End Select
    End Sub

End Class
