' Lists a location's contents on a scanning page: Page_Load narrows CtlListview2 to the location
' number passed in the MainKey request value.
Imports AWDataDictSch.MTMaterialSchema
Imports AWDataDictSch.MTSupplierSchema
Imports AWDataDictSch.MTCustomerSchema
Imports Fennoza
Imports AWDataDictSch.MTConvCalSchema
Imports AWDataDictSch.MTContainerSchema
Imports AWDataDictSch.MTCargoReceiptSchema
Imports AWDataDictSch.MTVehicleSchema
Imports AWDataDictSch.MTVehiclecatSchema
Imports AWDataDictSch.MTInoutDtlSchema
Imports AWDataDictSch.OAPersonnelSchema
Imports AWDataDictSch.MTLocationSchema
Imports AWDataDictSch.MTMaterialLevelSchema
Imports AWDataDictSch.MTOldInOutReasonSchema
Imports AWDataDictSch.MTOperationPriceSchema
Imports Fennoza.AWSysScript


Imports Fennoza.SysInterface
Imports AWCRMSvcMain
Imports System
Imports System.Math
Imports Fennoza.AWWMSMain

Partial Public Class ScanLCByPallet
    Inherits WelraVio.SysPageBase
    Public oInMain As New Fennoza.AWWMSMain.WMSInMain
#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Clears the base page's m_bCheckLogin flag during Init, before Page_Load runs.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '在此处放置使用设计器初始化 Web 窗体的用户代码
        '    CODEGEN: Private Web 窗体设计器所必需的方法调用
        '      不要使用代码编辑器修改它。
        InitializeComponent()
        '代码由管理员维护

        Me.m_bCheckLogin = False
    End Sub

#End Region

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        Me.CtlListview2.AttSQL = " and  MTLocation.LocationNo='" & Replace(Me.G_objService.SB_MyTrim(Request("MainKey")), "'", "''") & "' "
    End Sub


End Class
