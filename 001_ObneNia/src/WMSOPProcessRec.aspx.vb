Imports System.Web
Imports System.Web.UI
Imports ObneNia.WMSOPProcessRec
Imports Fennoza.AWWMSMain
Imports Fennoza.CalvoBex
Partial Public Class WMSOPProcessRec
	Inherits WelraVio.SysPageBase
	''' <summary>
	''' The single order object of the page: DoSave loads it, SaveToObj fills it from the page and
	''' SaveToDB stores it, while ShowFrObj copies it back onto the controls.
	''' </summary>
	Public oOutSale As New WMSOPOutSale
	''' <summary>
	''' Starts at -1, and DoSave copies it into InOrderBillID only when it saves a new order.
	''' </summary>
	Public lOrderbillID As Integer = -1
	Public oOBL As New AWSvcMain.SvcCBWholeBill
	Public Sub New()
		' Page_Load is attached here in the constructor, not with a Handles clause.
		AddHandler Me.Load, AddressOf Page_Load
	End Sub

	''' <summary>
	''' Binds oOutSale to the service and takes the order (OrderBillID) a new process order links to; the
	''' first request shows the stored record (MainKey) or the blank new one.
	''' </summary>
	Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
		oOutSale.SetService(G_objService)
		lOrderbillID = CInt(G_objService.SB_MyVal(Request("OrderBillID")))
		If Not IsPostBack Then
			If m_lKeyID > 0 Then
				If oOutSale.LoadFromDB(m_lKeyID) Then
					Call ShowFrObj()
				Else
					m_strErrorMsg = "Load Data Error!" & oOutSale.ErrorMessage
				End If
			Else
				Call ShowFrObj()
			End If
		End If
		BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
		BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
		Call PrvCheck()
	End Sub
	Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
		DoSave()
	End Sub
	Private Function DoSave() As Boolean
		Dim bRet As Boolean

		' A positive m_lKeyID means an existing order is being edited. Zero or a negative value
		' means a new order is created.
		If Me.m_lKeyID > 0 Then
			' Loading the stored order before SaveToObj means that fields not shown on the page
			' keep their saved values, and only the edited fields are overwritten.
			bRet = oOutSale.LoadFromDB(m_lKeyID)
			If bRet = True Then
				SaveToObj()   '解释编辑区到订货单像
				bRet = oOutSale.SaveToDB
				If bRet = True Then
				Else
					' The object status is put into the message as an integer so that a failed
					' save can be diagnosed.
					Me.m_strErrorMsg = "objStatus=" & CInt(oOutSale.ObjStatus) & "Save Data Error!" & oOutSale.ErrorMessage
				End If
			Else
				Me.m_strErrorMsg = "Save Data But Load Error!" & oOutSale.ErrorMessage & "Key=" & m_lKeyID
			End If
		Else
			SaveToObj()
			' Only new orders get OPType 3 and the link to lOrderbillID. An edited order keeps
			' whatever it loaded.
			oOutSale.OPType = 3
			oOutSale.InOrderBillID = lOrderbillID
			bRet = oOutSale.SaveToDB
			If bRet = True Then
				' After a successful save, the new OutSaleID is passed on as a string.
				PageAfterSaveInit(CStr(oOutSale.OutSaleID), "", 0)
			Else
				Me.m_strErrorMsg = "Save Data Error!" & oOutSale.ErrorMessage
			End If
		End If
		Return bRet
	End Function
	''' <summary>
	''' Mirror of SaveToObj. When a field is added or removed, change both lists in the same way so
	''' the data goes both ways.
	''' </summary>
	Private Sub ShowFrObj()
		txtOutSaleCode.Value = oOutSale.OutSaleCode
		txtOutSaleCustomerCode.Value = oOutSale.OutSaleCustomerCode
		txtOutSaleBarCode.Value = oOutSale.OutSaleBarCode
		mtDepartmentNo.Value = oOutSale.DepartmentNo
		mtCustomerFromNo.Value = oOutSale.CustomerFromNo
		dtOutSaleDate.Value = oOutSale.OutSaleDate
		dtMakingDate.Value = oOutSale.MakingDate
		mtWareHouseFromNo.Value = oOutSale.WareHouseFromNo
		ctPrcInType.Value = oOutSale.PrcInType
		mtMakingPersonNo.Value = oOutSale.MakingPersonNo
		ctCheckFlag.Value = oOutSale.CheckFlag
		mtCheckPersonNo.Value = oOutSale.CheckPersonNo
		dtCheckDate.Value = oOutSale.CheckDate
		mtFeeGrpToNo.Value = oOutSale.FeeGrpToNo
		txtOutSaleNote.Value = oOutSale.OutSaleNote


		txtCustomerToCode.Value = oOutSale.CustomerToCode
		txtCustomerFromCode.Value = oOutSale.CustomerFromCode

		mtOutSaleRef1No.Value = oOutSale.OutSaleRef1No
	End Sub
	Private Sub SaveToObj()
		oOutSale.OutSaleCode = txtOutSaleCode.Value
		oOutSale.OutSaleCustomerCode = txtOutSaleCustomerCode.Value
		oOutSale.OutSaleBarCode = txtOutSaleBarCode.Value
		oOutSale.DepartmentNo = mtDepartmentNo.Value
		oOutSale.CustomerFromNo = mtCustomerFromNo.Value
		oOutSale.OutSaleDate = dtOutSaleDate.Value
		oOutSale.MakingDate = dtMakingDate.Value
		oOutSale.WareHouseFromNo = mtWareHouseFromNo.Value
		oOutSale.PrcInType = ctPrcInType.Value
		oOutSale.MakingPersonNo = mtMakingPersonNo.Value
		oOutSale.CheckFlag = ctCheckFlag.Value
		oOutSale.CheckPersonNo = mtCheckPersonNo.Value
		oOutSale.CheckDate = dtCheckDate.Value
		oOutSale.FeeGrpToNo = mtFeeGrpToNo.Value
		oOutSale.OutSaleNote = txtOutSaleNote.Value


		oOutSale.CustomerToCode = txtCustomerToCode.Value
		oOutSale.CustomerFromCode = txtCustomerFromCode.Value

		oOutSale.OutSaleRef1No = mtOutSaleRef1No.Value
	End Sub
	Private Sub ShowData(lInPreMainID As Integer)

	End Sub

	Private Sub PrvCheck()

	End Sub
End Class
