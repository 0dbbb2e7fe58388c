Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports CalvoBex
Imports CalvoBex.SysConst
Imports WelraVio
Imports WelraVio.CustomControls
Imports Fennoza.AWSysPrevlige.MTEmployee
Imports AWSysMonthGrp
Imports AWSysMonthGrp.SvcMonthCost
Imports AWSysMonthGrp.SvcMonthCostDetail

Imports DorneZo.SvcCBWholeBill
Imports DorneZo.SvcTrkDriverArrange
Imports DorneZo.SvcTrkCarBill
Imports DorneZo.SvcOprTrkCarSchedual
Imports DorneZo.SvcTrkDeliverBill
Imports DorneZo.SvcTrkDeliverBatch
Imports DorneZo.SvcTrkOrderProcess
Imports DorneZo.SvcTrkOrderDetail
Imports DorneZo.SvcTrkItem
Imports LanleTec.SvcAccount
Imports LanleTec.SvcOrderFee
Imports RenveTor.SvcFinInterface
Imports DorneZo.SvcVehicleDispatch
Imports RenveTor.SvcInvoice
Imports Fennoza.AWFinMain

''' <summary>
''' Code-behind page built on the shared SysPageBase. It declares no controls or handlers beyond
''' the empty load hook, so what it renders comes only from its markup and the base class.
''' </summary>
Public Class TMSOrderFeeLoad
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' Wired to the Load event through Handles, so it runs on every request, postbacks
    ''' included, and does nothing.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        'Put user code to initialize the page here
    End Sub
End Class
