Imports System.Web.UI
Imports CalvoBex.SysConst
Imports CalvoBex.SysParts
Imports CalvoBex.SysService
Imports AWSvcMain
Imports WelraVio
Imports WelraVio.CustomControls
Partial Public Class TMSOrderSubFee : Inherits SysPageBase

    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents mtFeeObjectNo As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents mtMakingPersonNo As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents mtFeeTypeNo As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents ctCreditDebitType As Global.WelraVio.CustomControls.CtlConst
    Protected WithEvents ctCurrencyType As Global.WelraVio.CustomControls.CtlConst
    Protected WithEvents dtMakingDate As Global.WelraVio.CustomControls.CtlDate
    Protected WithEvents ctFeePayType As Global.WelraVio.CustomControls.CtlConst
    Protected WithEvents nmUnitPrice As Global.WelraVio.CustomControls.CtlNumber
    Protected WithEvents ctInitCurrType As Global.WelraVio.CustomControls.CtlConst
    Protected WithEvents nmUnit As Global.WelraVio.CustomControls.CtlNumber
    Protected WithEvents nmInitAmount As Global.WelraVio.CustomControls.CtlNumber
    Protected WithEvents nmFeeAmount As Global.WelraVio.CustomControls.CtlNumber
    Protected WithEvents nmExchangeRate As Global.WelraVio.CustomControls.CtlNumber
    Protected WithEvents ctAccountType As Global.WelraVio.CustomControls.CtlConst
    Protected WithEvents ctTaxAmount As Global.WelraVio.CustomControls.CtlConst
    Protected WithEvents CtUnitType As Global.WelraVio.CustomControls.CtlConst
    Protected WithEvents txtFeeNote As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtPrintFeeName As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents nmPrintAmount As Global.WelraVio.CustomControls.CtlNumber
    Protected WithEvents mtDepartmentNo As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents BtnSave1 As Global.WelraVio.CustomControls.CtlButton
    Protected WithEvents BtnNew1 As Global.WelraVio.CustomControls.CtlButton
    Protected WithEvents BtnBack As Global.WelraVio.CustomControls.CtlButton
    Protected WithEvents BtnSave As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnNew As Global.System.Web.UI.HtmlControls.HtmlInputButton

    Dim oFee As New SvcOrderFee
    Public lOK As Integer = 0

    ''' <summary>
    ''' Saves the fee in one of two ways, chosen by m_lKeyID. A key above zero means an existing
    ''' fee: it is reloaded from the database, every form value is written over it, and it is saved
    ''' again. Otherwise a new fee is built from the linked document IDs in the request and then
    ''' from the form values. Errors go into m_strErrorMsg and no exception is raised here.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        oFee.SetService(G_objService)
        If m_lKeyID > 0 Then
            If Not oFee.LoadFromDB(m_lKeyID) Then m_strErrorMsg = "Load Data Error!" & oFee.ErrorMessage
        ElseIf Not IsPostBack Then
            SubSetAllID(oFee)
            SubSetDefValue(oFee)
            oFee.ExchangeRate = 1
            oFee.MakingDate = Now
            oFee.MakingPersonNo = G_objService.LG_GetParaStr(101)
            oFee.DepartmentNo = G_objService.LG_GetParaStr(100)
        End If
        If Not IsPostBack Then
            ShowFrObj()
            PrvCheck()
        End If
    End Sub

    Private Sub BtnSave_ServerClick(sender As Object, e As System.EventArgs) Handles BtnSave.ServerClick
        If m_lKeyID > 0 Then
            ' If the reload fails, nothing is copied or saved, and the message records the key
            ' that could not be loaded.
            If oFee.LoadFromDB(m_lKeyID) = True Then
                SaveToObj()
                If oFee.SaveToDB() = True Then
                    ' The saved status is written to ViewState only on this existing-record path.
                    ' A successful new save leaves ViewState as it was.
                    ViewState("VS_ObjStatus") = SysObjStatusConstants.SB_SAVE
                Else
                    m_strErrorMsg = "objStatus=" & Convert.ToString(oFee.ObjStatus) & "Save Data Error!" & oFee.ErrorMessage
                End If
            Else '装入数据错误
                m_strErrorMsg = "Save Data But Load Error!" & oFee.ErrorMessage & "Key=" & m_lKeyID
            End If
        Else
            ' The document IDs must be set before SaveToObj. SaveToObj then assigns UnitType from
            ' CtUnitType, so the control's value replaces any UnitType taken from the request.
            SubSetAllID(oFee)
            SaveToObj()
            If oFee.SaveToDB() = True Then

            Else
                m_strErrorMsg = "Save Data Error!" & oFee.ErrorMessage
            End If
        End If
        ' This is set whether the save succeeded or failed, so it only shows that a save was
        ' attempted. The outcome is in m_strErrorMsg.
        lOK = 1
    End Sub
    ''' <summary>
    ''' Builds the query string for a blank entry on the same document. Only the five document IDs
    ''' that are above zero are carried over, while CDType, AccType and UnitType are always added.
    ''' These names match the ones SubSetAllID and SubSetDefValue read, so the next entry keeps its
    ''' document link and defaults. For example, InMainID 12, CDType 1, AccType 0 and UnitType 2
    ''' give "InMainID=12&amp;CDType=1&amp;AccType=0&amp;UnitType=2". The IDs come from oFee as it
    ''' stands in this request.
    ''' </summary>
    Private Sub BtnNew_ServerClick(sender As Object, e As System.EventArgs) Handles BtnNew.ServerClick
        Dim strPara As String = ""
        If oFee.InMainID > 0 Then strPara += "&InMainID=" & oFee.InMainID
        If oFee.OutMainID > 0 Then strPara += "&OutMainID=" & oFee.OutMainID
        If oFee.OrderBillID > 0 Then strPara += "&OrderBillID=" & oFee.OrderBillID
        If oFee.HBillID > 0 Then strPara += "&HBillID=" & oFee.HBillID
        If oFee.OutPreMainID > 0 Then strPara += "&OutPreMainID=" & oFee.OutPreMainID
        strPara += "&CDType=" & oFee.CreditDebitType
        strPara += "&AccType=" & oFee.AccountType
        strPara += "&UnitType=" & oFee.UnitType

        ' Drops the leading "&". The string is never empty here because the three type parameters
        ' are always appended.
        strPara = Right(strPara, strPara.Length - 1)
        PageAfterSaveInit(-1, strPara, 0)
    End Sub
    ''' <summary>
    ''' Copies every fee property into its form control, in the opposite direction to SaveToObj.
    ''' When a field is added, both methods need the same entry or the value will not round-trip.
    ''' </summary>
    Private Sub ShowFrObj()
        mtFeeObjectNo.Value = oFee.FeeObjectNo
        mtFeeTypeNo.Value = oFee.FeeTypeNo
        nmUnit.Value = oFee.Unit
        nmUnitPrice.Value = oFee.UnitPrice
        nmFeeAmount.Value = oFee.FeeAmount
        ctCreditDebitType.Value = oFee.CreditDebitType
        ctCurrencyType.Value = oFee.CurrencyType
        ctAccountType.Value = oFee.AccountType
        txtFeeNote.Value = oFee.FeeNote
        ctFeePayType.Value = oFee.FeePayType
        nmPrintAmount.Value = oFee.PrintAmount
        dtMakingDate.Value = oFee.MakingDate
        mtMakingPersonNo.Value = oFee.MakingPersonNo
        txtPrintFeeName.Value = oFee.PrintFeeName
        ctTaxAmount.Value = oFee.TaxAmount
        CtUnitType.Value = oFee.UnitType
        ctInitCurrType.Value = oFee.InitCurrType
        nmInitAmount.Value = oFee.InitAmount
        nmExchangeRate.Value = oFee.ExchangeRate
        mtDepartmentNo.Value = oFee.DepartmentNo
    End Sub
    ''' <summary>
    ''' Copies every control value into oFee without condition. On the existing-record path this
    ''' overwrites all loaded values with the posted ones, including blanks.
    ''' </summary>
    Private Sub SaveToObj()

        oFee.ExchangeRate = nmExchangeRate.Value
        oFee.FeeObjectNo = mtFeeObjectNo.Value
        oFee.FeeTypeNo = mtFeeTypeNo.Value
        oFee.Unit = nmUnit.Value
        oFee.UnitPrice = nmUnitPrice.Value
        oFee.FeeAmount = nmFeeAmount.Value
        oFee.CreditDebitType = ctCreditDebitType.Value
        oFee.AccountType = ctAccountType.Value
        oFee.FeeNote = txtFeeNote.Value
        oFee.FeePayType = ctFeePayType.Value
        oFee.PrintAmount = nmPrintAmount.Value
        oFee.MakingDate = dtMakingDate.Value
        oFee.MakingPersonNo = mtMakingPersonNo.Value
        oFee.PrintFeeName = txtPrintFeeName.Value
        oFee.TaxAmount = ctTaxAmount.Value
        oFee.UnitType = CtUnitType.Value
        oFee.InitCurrType = ctInitCurrType.Value
        oFee.DepartmentNo = mtDepartmentNo.Value
        oFee.InitAmount = nmInitAmount.Value
        oFee.CurrencyType = ctCurrencyType.Value
    End Sub


    ''' <summary>
    ''' The parameter hides the page field of the same name, so the caller decides which fee object
    ''' receives the IDs. Each request value goes through SB_MyVal and is assigned only if it is
    ''' above zero. Missing, zero or negative values therefore leave the existing property
    ''' unchanged, rather than clearing it.
    ''' </summary>
    Private Sub SubSetAllID(ByVal oFee As SvcOrderFee)
        If G_objService.SB_MyVal(Request("OrderBillID")) > 0 Then oFee.OrderBillID = G_objService.SB_MyVal(Request("OrderBillID"))
        If G_objService.SB_MyVal(Request("HBillID")) > 0 Then oFee.HBillID = G_objService.SB_MyVal(Request("HBillID"))
        If G_objService.SB_MyVal(Request("ConBillID")) > 0 Then oFee.ConBillID = G_objService.SB_MyVal(Request("ConBillID"))
        If G_objService.SB_MyVal(Request("FinInterfaceID")) > 0 Then oFee.FinInterfaceID = G_objService.SB_MyVal(Request("FinInterfaceID"))
        If G_objService.SB_MyVal(Request("InMainID")) > 0 Then oFee.InMainID = G_objService.SB_MyVal(Request("InMainID"))
        If G_objService.SB_MyVal(Request("InvoiceID")) > 0 Then oFee.InvoiceID = G_objService.SB_MyVal(Request("InvoiceID"))
        If G_objService.SB_MyVal(Request("OrderProcessID")) > 0 Then oFee.OrderProcessID = G_objService.SB_MyVal(Request("OrderProcessID"))
        If G_objService.SB_MyVal(Request("OutPreMainID")) > 0 Then oFee.OutPreMainID = G_objService.SB_MyVal(Request("OutPreMainID"))
        If G_objService.SB_MyVal(Request("OutMainID")) > 0 Then oFee.OutMainID = G_objService.SB_MyVal(Request("OutMainID"))
        If G_objService.SB_MyVal(Request("TrkCarBillID")) > 0 Then oFee.TrkCarBillID = G_objService.SB_MyVal(Request("TrkCarBillID"))
        If G_objService.SB_MyVal(Request("TrkCarDetailID")) > 0 Then oFee.TrkCarDetailID = G_objService.SB_MyVal(Request("TrkCarDetailID"))
        If G_objService.SB_MyVal(Request("TruckBillID")) > 0 Then oFee.TruckBillID = G_objService.SB_MyVal(Request("TruckBillID"))
        If G_objService.SB_MyVal(Request("VoucherID")) > 0 Then oFee.VoucherID = G_objService.SB_MyVal(Request("VoucherID"))
        If G_objService.SB_MyVal(Request("FinInterfaceID")) > 0 Then oFee.FinInterfaceID = G_objService.SB_MyVal(Request("FinInterfaceID"))
        If G_objService.SB_MyVal(Request("Out1ID")) > 0 Then oFee.Out1ID = G_objService.SB_MyVal(Request("Out1ID"))
        If G_objService.SB_MyVal(Request("Out2ID")) > 0 Then oFee.Out2ID = G_objService.SB_MyVal(Request("Out2ID"))
        If G_objService.SB_MyVal(Request("Out3ID")) > 0 Then oFee.Out3ID = G_objService.SB_MyVal(Request("Out3ID"))
        If G_objService.SB_MyVal(Request("Out4ID")) > 0 Then oFee.Out4ID = G_objService.SB_MyVal(Request("Out4ID"))
        If G_objService.SB_MyVal(Request("Out5ID")) > 0 Then oFee.Out5ID = G_objService.SB_MyVal(Request("Out5ID"))
        If G_objService.SB_MyVal(Request("UnitType")) > 0 Then oFee.UnitType = G_objService.SB_MyVal(Request("UnitType"))
    End Sub
    ''' <summary>
    ''' Fills defaults for a new fee from the request. CDType, AccType and UnitType are assigned
    ''' even when they are absent, so they can become whatever SB_MyVal returns for a missing value.
    ''' A billed-party query is then chosen from the linked document IDs.
    ''' </summary>
    Private Sub SubSetDefValue(ByVal oFee As SvcOrderFee)
        Dim strFeeNo As String = "", rsTemp As ADODB.Recordset
        oFee.CreditDebitType = G_objService.SB_MyVal(Request("CDType"))
        oFee.AccountType = G_objService.SB_MyVal(Request("AccType"))
        oFee.UnitType = G_objService.SB_MyVal(Request("UnitType"))
        ' Each later If replaces strFeeNo, so the last positive ID wins. The order of precedence
        ' is HBillID, then OutMainID, then OutPreMainID, then InMainID, then OrderBillID. For
        ' example, OrderBillID=5 with OutMainID=9 looks up WMSOutMain row 9. The ID is inserted as
        ' the numeric result of SB_MyVal, not as the raw request text.
        If G_objService.SB_MyVal(Request("OrderBillID")) > 0 Then strFeeNo = "Select CustomerNo AS FeeObjNo From SvcOrderBill,SvcOrderCustomer Where SvcOrderBill.OrderCustomerID=SvcOrderCustomer.OrderCustomerID And SvcOrderBill.OrderBillID=" & G_objService.SB_MyVal(Request("OrderBillID"))


        If G_objService.SB_MyVal(Request("InMainID")) > 0 Then strFeeNo = "Select InCustomerNo AS FeeObjNo From WMSInMain Where WMSInMain.InMainID=" & G_objService.SB_MyVal(Request("InMainID"))

        If G_objService.SB_MyVal(Request("OutPreMainID")) > 0 Then strFeeNo = "Select PreOutCustomerNo AS FeeObjNo From WMSOutPreMain Where WMSOutPreMain.OutPreMainID=" & G_objService.SB_MyVal(Request("OutPreMainID"))

        If G_objService.SB_MyVal(Request("OutMainID")) > 0 Then strFeeNo = "Select OutCustomerNo AS FeeObjNo From WMSOutMain Where WMSOutMain.OutMainID=" & G_objService.SB_MyVal(Request("OutMainID"))


        If G_objService.SB_MyVal(Request("HBillID")) > 0 Then strFeeNo = "Select CustomerNo AS FeeObjNo From SvcHBill,SvcOrderCustomer Where SvcHBill.OrderCustomerID=SvcOrderCustomer.OrderCustomerID And SvcHBill.HBillID=" & G_objService.SB_MyVal(Request("HBillID"))

        ' No query runs when none of the five IDs is positive, and FeeObjectNo keeps its current
        ' value.
        If strFeeNo.Length > 0 Then
            rsTemp = G_objService.DB_ExecSelectSQL(strFeeNo, False)
            ' Only the first returned row is used. An empty result leaves FeeObjectNo unchanged,
            ' and the value is trimmed with SB_MyTrim.
            If rsTemp.EOF = False Then oFee.FeeObjectNo = G_objService.SB_MyTrim(rsTemp.Fields("FeeObjNo").Value)
            rsTemp.Close()
        End If

    End Sub

    Private Sub PrvCheck()

    End Sub

End Class
