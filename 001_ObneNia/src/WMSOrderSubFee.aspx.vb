Imports System.Web.UI
Imports CalvoBex.SysConst
Imports System.Math

Partial Public Class WMSOrderSubFee
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' The controls declared below hold the fee's fields on the page, and ShowFrObj and SaveToObj
    ''' copy their values to and from oFee property by property.
    ''' </summary>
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
    ''' <summary>
    ''' These two HTML buttons raise ServerClick, which drives the save and new handlers below; the
    ''' CtlButton fields above have no handlers in this class.
    ''' </summary>
    Protected WithEvents BtnSave As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnNew As Global.System.Web.UI.HtmlControls.HtmlInputButton

    ''' <summary>
    ''' A new page instance is built for each request, so this fee object starts empty on every
    ''' postback unless something loads it.
    ''' </summary>
    Dim oFee As New AWSvcMain.SvcOrderFee
    ''' <summary>
    ''' Becomes 1 only at the end of BtnSave_ServerClick, whether or not the save succeeded; a
    ''' failure shows only in m_strErrorMsg.
    ''' </summary>
    Public lOK As Integer = 0

    ''' <summary>
    ''' Load is wired by AddHandler here rather than by a Handles clause.
    ''' </summary>
    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    ''' <summary>
    ''' Binds oFee to the service; the first request shows the stored fee (MainKey) or a new one with the
    ''' defaults SubSetDefValue takes from the address.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oFee.SetService(G_objService)
        If Not IsPostBack Then
            If m_lKeyID > 0 Then
                If oFee.LoadFromDB(m_lKeyID) Then
                    Call ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" & oFee.ErrorMessage
                End If
            Else
                SubSetDefValue(oFee)
                Call ShowFrObj()
            End If
        End If
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
        Call PrvCheck()
    End Sub

#Region " Web 窗体设计器生成的代码 "

    ''' <summary>
    ''' A positive m_lKeyID means an existing fee. The record is reloaded before the form is
    ''' applied, so properties the form does not carry, such as the order link IDs, keep their
    ''' stored values. Any other key means a new fee: the links come from the address first, then
    ''' the form. Because SaveToObj runs second, a UnitType taken from the address is overwritten by
    ''' CtUnitType. For example, UnitType=3 in the address with 1 chosen on the form saves 1.
    ''' </summary>
    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        If m_lKeyID > 0 Then
            If oFee.LoadFromDB(m_lKeyID) Then
                SaveToObj()
                If oFee.SaveToDB Then
                    ' Only a successful update of an existing fee sets this status; insert success
                    ' takes the empty branch below.
                    ViewState("VS_ObjStatus") = SysObjStatusConstants.Saved
                Else
                    m_strErrorMsg = "objStatus=" & Convert.ToString(CInt(oFee.ObjStatus)) & "Save Data Error!" & oFee.ErrorMessage
                End If
            Else
                ' A failed reload means SaveToObj and SaveToDB never run for this key.
                m_strErrorMsg = "Save Data But Load Error!" & oFee.ErrorMessage & "Key=" & m_lKeyID
            End If
        Else
            SubSetAllID(oFee)
            SaveToObj()
            If oFee.SaveToDB Then
            Else
                m_strErrorMsg = "Save Data Error!" & oFee.ErrorMessage
            End If
        End If

        lOK = 1
    End Sub

    ''' <summary>
    ''' Builds the address parameters for a blank entry on the same order. Only positive link IDs
    ''' from oFee are added, but the three type values are always added.
    ''' </summary>
    Private Sub BtnNew_ServerClick(sender As Object, e As EventArgs) Handles BtnNew.ServerClick
        Dim strPm As String = ""
        If oFee.InMainID > 0 Then strPm = strPm & "&InMainID=" & oFee.InMainID
        If oFee.OutMainID > 0 Then strPm = strPm & "&OutMainID=" & oFee.OutMainID
        If oFee.OrderBillID > 0 Then strPm = strPm & "&OrderBillID=" & oFee.OrderBillID
        If oFee.HBillID > 0 Then strPm = strPm & "&HBillID=" & oFee.HBillID
        If oFee.OutPreMainID > 0 Then strPm = strPm & "&OutPreMainID=" & oFee.OutPreMainID
        ' Because CDType is always appended, strPm is never empty, so the Right call below has a
        ' non-negative length.
        strPm = strPm & "&CDType=" & oFee.CreditDebitType
        strPm = strPm & "&AccType=" & oFee.AccountType
        strPm = strPm & "&UnitType=" & oFee.UnitType
        ' Drops the leading "&". For example, with only InMainID=12 and types 1, 2 and 0,
        ' "&InMainID=12&CDType=1&AccType=2&UnitType=0" becomes
        ' "InMainID=12&CDType=1&AccType=2&UnitType=0".
        strPm = Microsoft.VisualBasic.Right(strPm, strPm.Length - 1)
        ' The -1 key is a value that the m_lKeyID > 0 test in the save handler would treat as a
        ' new record.
        PageAfterSaveInit(-1, strPm, 0)
    End Sub

    ''' <summary>
    ''' Pushes every form-backed property of oFee into its control. It mirrors SaveToObj field for
    ''' field, so a field added to one must be added to the other.
    ''' </summary>
    Private Sub ShowFrObj()
        Me.mtFeeObjectNo.Value = oFee.FeeObjectNo
        Me.mtFeeTypeNo.Value = oFee.FeeTypeNo
        Me.nmUnit.Value = oFee.Unit
        Me.nmUnitPrice.Value = oFee.UnitPrice
        Me.nmFeeAmount.Value = oFee.FeeAmount
        Me.ctCreditDebitType.Value = oFee.CreditDebitType
        Me.ctCurrencyType.Value = oFee.CurrencyType
        Me.ctAccountType.Value = oFee.AccountType
        Me.txtFeeNote.Value = oFee.FeeNote
        Me.ctFeePayType.Value = oFee.FeePayType
        Me.nmPrintAmount.Value = oFee.PrintAmount
        Me.dtMakingDate.Value = oFee.MakingDate
        Me.mtMakingPersonNo.Value = oFee.MakingPersonNo
        Me.txtPrintFeeName.Value = oFee.PrintFeeName
        Me.ctTaxAmount.Value = oFee.TaxAmount
        Me.CtUnitType.Value = oFee.UnitType
        Me.ctInitCurrType.Value = oFee.InitCurrType
        Me.nmInitAmount.Value = oFee.InitAmount
        Me.nmExchangeRate.Value = oFee.ExchangeRate
        Me.mtDepartmentNo.Value = oFee.DepartmentNo
    End Sub

    ''' <summary>
    ''' Overwrites each form-backed property of oFee with its control value. It does not touch link
    ''' IDs, so on the update path the values from LoadFromDB survive and on the insert path those
    ''' from SubSetAllID survive.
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
    ''' The parameter shadows the oFee field, and the caller passes that field, so both names refer
    ''' to the same object. Each link is copied only when its address value is greater than zero, so
    ''' a link the address lacks or gives as zero keeps whatever the object already holds.
    ''' </summary>
    Private Sub SubSetAllID(ByVal oFee As AWSvcMain.SvcOrderFee)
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
        ' On the save path this value is replaced by SaveToObj, which reads CtUnitType afterwards.
        If G_objService.SB_MyVal(Request("UnitType")) > 0 Then oFee.UnitType = G_objService.SB_MyVal(Request("UnitType"))

    End Sub
    ''' <summary>
    ''' Fills defaults for a new fee from the address. Unlike SubSetAllID, the three type values are
    ''' assigned unconditionally, so a missing parameter still overwrites them with whatever
    ''' SB_MyVal returns. The customer lookup then picks one source order by ID.
    ''' </summary>
    Private Sub SubSetDefValue(ByVal oFee As AWSvcMain.SvcOrderFee)

        Dim strSQL As String = ""
        oFee.CreditDebitType = G_objService.SB_MyVal(Request("CDType"))
        oFee.AccountType = G_objService.SB_MyVal(Request("AccType"))
        oFee.UnitType = G_objService.SB_MyVal(Request("UnitType"))

        If G_objService.SB_MyVal(Request("OrderBillID")) > 0 Then
            ' Order bills hold no customer number directly; it is reached through OrderCustomerID
            ' in SvcOrderCustomer. SvcHBill below uses the same join.
            strSQL = "Select CustomerNo AS FeeObjNo From SvcOrderBill,SvcOrderCustomer Where SvcOrderBill.OrderCustomerID=SvcOrderCustomer.OrderCustomerID And SvcOrderBill.OrderBillID=" & G_objService.SB_MyVal(Request("OrderBillID"))
        End If
        If G_objService.SB_MyVal(Request("InMainID")) > 0 Then
            strSQL = "Select InCustomerNo AS FeeObjNo From WMSInMain Where WMSInMain.InMainID=" & G_objService.SB_MyVal(Request("InMainID"))
        End If
        If G_objService.SB_MyVal(Request("OutPreMainID")) > 0 Then
            strSQL = "Select PreOutCustomerNo AS FeeObjNo From WMSOutPreMain Where WMSOutPreMain.OutPreMainID=" & G_objService.SB_MyVal(Request("OutPreMainID"))
        End If
        If G_objService.SB_MyVal(Request("OutMainID")) > 0 Then
            strSQL = "Select OutCustomerNo AS FeeObjNo From WMSOutMain Where WMSOutMain.OutMainID=" & G_objService.SB_MyVal(Request("OutMainID"))
        End If
        If G_objService.SB_MyVal(Request("HBillID")) > 0 Then
            strSQL = "Select CustomerNo AS FeeObjNo From SvcHBill,SvcOrderCustomer Where SvcHBill.OrderCustomerID=SvcOrderCustomer.OrderCustomerID And SvcHBill.HBillID=" & G_objService.SB_MyVal(Request("HBillID"))
        End If
        ' When the address carries none of these IDs, no query runs and FeeObjectNo keeps its
        ' current value.
        If strSQL.Length > 0 Then
            Dim rsTemp As ADODB.Recordset = G_objService.DB_ExecSelectSQL(strSQL, False)
            ' Only the first row is read; no match leaves FeeObjectNo unchanged.
            If Not rsTemp.EOF Then
                oFee.FeeObjectNo = G_objService.SB_MyTrim(rsTemp.Fields("FeeObjNo").Value)
            End If
        End If

    End Sub
#End Region

    Private Sub PrvCheck()
    End Sub

End Class
