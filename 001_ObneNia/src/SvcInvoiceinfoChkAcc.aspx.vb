' Raises one invoice from a finished account statement. Page_Load runs on every request, including
' postbacks, and loads the statement named by the ChkID request value into lChkAccID, strName and
' lCDType; it fills form defaults only on the first display. The save click runs after Load and
' relies on those fields: it gathers and checks the statement's fee IDs, fills oInvo, saves it and
' links the fees. lOK stays -1 when untouched, becomes 0 when loading stops or a save step fails,
' and becomes 1 on success.
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports NPOI.HSSF.UserModel
Imports NPOI.POIFS.FileSystem
Imports NPOI.HPSF

Imports NPOI.HSSF.Extractor
Imports NPOI.SS.UserModel

Imports CalvoBex.Utilities


Imports Fennoza.AWFinMain
Imports Fennoza.AWSysWeb
Imports CalvoBex.BaseClass
Imports DorneZo
Imports CalvoBex.PureClass
Imports SelveLio

Partial Public Class SvcInvoiceinfoChkAcc
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' Holds page state for issuing invoices from a checked statement: invoice and partial-bill
    ''' objects created with the page, plus the statement ID, a type code and a fee ID string.
    ''' </summary>
    Public oInvo As New SvcInvoice
    Public oHBL As New SvcCBPartBill
    Public lChkAccID As Int32
    Public lCDType As Int32
    Public strFeeIDs As String
    ''' <summary>
    ''' Starts at -1 rather than zero.
    ''' </summary>
    Public lOK As Int32 = -1
    Public strName As String = ""

    '装载对账单(ChkID):须已完成,带出结算对象与默认开票值
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        lChkAccID = G_objService.SB_MyVal(Request("ChkID"))
        Dim dt As DataTable = G_objService.DB_ExecSelectSQLTable("select * from SvcCheckNote where CheckNoteID=" & lChkAccID, False)
        ' A missing row sets lOK to 0 and ends the load, so no defaults are filled.
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then
            Response.Write("<script>alert('未查到对账单，无数据！');</script>")
            lOK = 0
            Exit Sub
        End If
        strName = dt.Rows(0)!CheckNoteFlowCode.ToString
        ' Val reads the flag's leading number, so "1" passes while "0", an empty value or text
        ' such as "Y" all count as unfinished.
        If Val(dt.Rows(0)!FinishFlag.ToString) = 0 Then
            Response.Write("<script>alert('对账单：" & System.Web.HttpUtility.JavaScriptStringEncode(strName) & "完成标志为N，请先完成后在进行开票');</script>")
            lOK = 0
            Exit Sub
        End If
        lCDType = Val(dt.Rows(0)!ChkCdtDbtType.ToString)
        ' Defaults are written only on the first display so that values the user edits survive the
        ' postback.
        If Not IsPostBack Then
            Me.mtAccountObjectNo.Value = dt.Rows(0)!CheckObjectNo.ToString
            Me.mtoverobject.Value = dt.Rows(0)!CheckObjectNo.ToString
            Me.mtKPDepartmentNo.Value = G_objService.LG_GetParaStr(100)
            Me.ctFeeName.Value = 4
            Me.ctInvoiceType.Value = 1
            Me.nmUSDExchangeRate.Value = 1
        End If
    End Sub

    '按对账单的费用生成发票
    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        ' lOK drops to 0 before any work, so it only reaches 1 when both saving steps below
        ' succeed.
        lOK = 0
        strFeeIDs = Fennoza.AWFinMain.SvcInvoice.GetGetFeeIDsByChkID(G_objService, lChkAccID)
        oInvo.SetService(G_objService)
        ' Fees are checked against the chosen currency and rate before the invoice is touched; on
        ' failure the object's message goes to m_strErrorMsg and nothing is saved.
        If Not oInvo.ChkFeeToInvo(strFeeIDs, 0, ctCurrencyType.Value, nmUSDExchangeRate.Value) Then
            m_strErrorMsg = oInvo.ErrorMessage
            Exit Sub
        End If
        ' Clearing comes first so the values assigned below are not wiped.
        oInvo.ClearData(False)
        oInvo.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatNoChanged
        oInvo.InvoiceCode = oInvo.FlowNo()
        oInvo.CreditDebitType = lCDType
        oInvo.InvoiceType = ctInvoiceType.Value
        oInvo.CurrencyType = ctCurrencyType.Value
        oInvo.USDExchangeRate = nmUSDExchangeRate.Value
        oInvo.TaxRate = ctTaxRate.Value
        oInvo.InvoModeFlag = ctInvoModeFlag.Value
        oInvo.KPDepartmentNo = mtKPDepartmentNo.Value
        oInvo.DepartmentNo = G_objService.LG_GetParaStr(100)
        oInvo.AccountObjectNo = mtAccountObjectNo.Value
        oInvo.OverObject = mtoverobject.Value
        oInvo.ObjectName = txtobjectname.Value
        oInvo.InvoiceNote = txtInvoiceNote.Value
        oInvo.ChkNoteFlowCode = strName
        oInvo.MakingPersonNo = G_objService.LG_GetParaStr(101)
        oInvo.MakingDate = Now
        ' AndAlso runs MakInvoice only after SaveToDB succeeds, passing the InvoiceID read after
        ' that save; either failure leaves lOK at 0 with the object's message.
        If oInvo.SaveToDB() AndAlso oInvo.MakInvoice(strFeeIDs, oInvo.InvoiceID, lCDType) Then lOK = 1 Else m_strErrorMsg = oInvo.ErrorMessage
    End Sub

End Class
