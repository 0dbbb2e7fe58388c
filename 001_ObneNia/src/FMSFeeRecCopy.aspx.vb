Imports WelraVio
Imports Fennoza.AWSysPrevlige
Imports System.Web.UI.WebControls
Imports CalvoBex.AWAttack
Imports DorneZo

Partial Public Class FMSFeeRecCopy
    Inherits SysPageBase

    ''' <summary>
    ''' Public fields are created anew with each page instance, so their values last one request
    ''' unless saved elsewhere.
    ''' </summary>
    Public oHBL As New DorneZo.SvcCBPartBill
    Public oOMSLs As New OMSLSOrder
    Public lFatherKey As Integer
    Public lMainKey As Integer
    Public lOBLID As Integer

End Class
