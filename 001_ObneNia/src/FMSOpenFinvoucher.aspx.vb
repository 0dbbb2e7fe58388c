Imports WelraVio
Imports Fennoza.AWFinMain
Partial Public Class FMSOpenFinvoucher
	Inherits SysPageBase
	''' <summary>
	''' Finance voucher object for this page, created when the page instance is constructed.
	''' </summary>
	Public fin As New FinVoucher
	Public vouchercode As String
#Region " Web 窗体设计器生成的代码 "

	''' <summary>
	''' Registers Page_Load for the Load event at construction, before the page lifecycle begins.
	''' </summary>
	Public Sub New()
		AddHandler Me.Load, AddressOf Page_Load
	End Sub

#End Region

End Class
