Imports Fennoza.AWFinMain.SvcInvoice
Imports Fennoza.AWFinMain

''' <summary>
''' Loads the statements of account named by the comma-separated ChkID request value, checks that
''' each is finished and that all share one customer, merges their system flags and flow codes, and
''' fills the invoice form with that customer and default values. Page_Load does all the work on
''' every request. A failed check writes an alert script into the response and sets lOK to 0. Form
''' defaults are set only on the first request, while the tax-rate change hook and the selector
''' parameters are set on every load.
''' </summary>
Public Class SvcMergeInvChkAcc
    Inherits WelraVio.SysPageBase
    Public oInvo As New Fennoza.AWFinMain.SvcInvoice
    Public oHBL As New DorneZo.SvcCBPartBill
    Public strChkAccID As String
    Public lCDType As Integer '默认为费用类别
    Public strFeeIDs As String '要做开票的费用IDs，“，”隔开
    ''' <summary>
    ''' Stays -1 unless a check below fails, which sets it to 0.
    ''' </summary>
    Public lOK As Integer = -1
    Public strName As String = ""
    Public lTMSFlag As Integer '只要有一个是true则就是true
    Public lWMSFlag As Integer '只要有一个是true则就是true
    Public lFMSFlag As Integer '只要有一个是true则就是true
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        lCDType = G_objService.SB_MyVal(Request("CreditDebitType"))
        strChkAccID = G_objService.SB_MyTrim(Request("ChkID"))
        Dim dt As DataTable
        Dim sIDs As New List(Of String)
        If strChkAccID IsNot Nothing Then
            ' Only parts that parse as a Long are kept, so "12, x,7" yields 12 and 7, and only
            ' digits reach the SQL text.
            For Each sPart As String In strChkAccID.Split(","c)
                Dim lID As Long
                If Long.TryParse(Trim(sPart), lID) Then sIDs.Add(lID.ToString())
            Next
        End If
        Dim sSql As String = " select  * from SvcCheckNote where CheckNoteID in(" + String.Join(",", sIDs) + ")"
        dt = G_objService.DB_ExecSelectSQLTable(sSql, False)
        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 Then
                For i As Integer = 0 To dt.Rows.Count - 1 Step 1
                    ' The first unfinished statement ends the whole load, so later rows are not
                    ' checked and the form is left unfilled.
                    If Val(dt.Rows(i)!FinishFlag.ToString) = 0 Then
                        Response.Write("<script>alert('对账单：" & dt.Rows(i)!CheckNoteFlowCode.ToString & "完成标志为N，请先完成后在进行合并开票');</script>")
                        lOK = 0
                        Exit Sub
                    End If

                    '此处做判断，所选客户一致性判断。
                    If i > 0 Then
                        ' Each row is compared with the one before it, so every row must match the
                        ' first row's customer. A mismatch sets lOK to 0 but lets the loop run on.
                        If dt.Rows(i)!CheckObjectNo.ToString = "" Then
                            Response.Write("<script>alert('对账单：" & dt.Rows(i)!CheckNoteFlowCode.ToString & "无有效客户，不可进行开票动作');</script>")
                            lOK = 0
                        End If

                        If dt.Rows(i)!CheckObjectNo.ToString <> dt.Rows(i - 1)!CheckObjectNo.ToString Then
                            Response.Write("<script>alert('选择对账客户不一致，不可进行开票动作');</script>")
                            lOK = 0
                        End If
                    End If

                    ' The flag moves from 0 to 1 once any row has 1, and then stays at 1.
                    If Val(dt.Rows(i)!isTMSFlag.ToString) = 1 And lTMSFlag = 0 Then
                        lTMSFlag = 1
                    End If
                    If Val(dt.Rows(i)!isWMSFlag.ToString) = 1 And lWMSFlag = 0 Then
                        lWMSFlag = 1
                    End If
                    If Val(dt.Rows(i)!isFMSFlag.ToString) = 1 And lFMSFlag = 0 Then
                        lFMSFlag = 1
                    End If
                    ' Flow codes are joined in row order with no separator between them.
                    strName = strName & dt.Rows(i)!CheckNoteFlowCode.ToString

                Next
                ' The first row's credit/debit type replaces the value taken from the request.
                lCDType = Val(dt.Rows(0)!ChkCdtDbtType.ToString)
                Me.mtAccountObjectNo.Value = dt.Rows(0)!CheckObjectNo.ToString
                Me.mtoverobject.Value = dt.Rows(0)!CheckObjectNo.ToString

            Else
                Response.Write("<script>alert('未查到对账单，无数据！');</script>")
                lOK = 0
                Exit Sub
            End If

        Else
            Response.Write("<script>alert('未查到对账单，请联系管理员');</script>")
            lOK = 0
            Exit Sub
        End If
        ' Defaults are applied only on the first request, so values the user edits survive
        ' postbacks.
        If Not IsPostBack Then
            Me.mtKPDepartmentNo.Value = G_objService.LG_GetParaStr(100)
            Me.ctFeeName.Value = 4
            Me.ctInvoiceType.Value = 1
            Me.nmUSDExchangeRate.Value = 1
        Else
        End If

        ctTaxRate.AttEvents = "onchange|onChangeTax()"
        mtAccountObjectNo.SelPara = "AccountObjectNo"
        mtoverobject.SelPara = "overobject"
    End Sub

    '合并所选对账单的费用生成一张发票
    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        lOK = 0
        strFeeIDs = Fennoza.AWFinMain.SvcInvoice.GetChkBreakFeeIDs(G_objService, strChkAccID, -1)
        oInvo.SetService(G_objService)
        If Not oInvo.ChkFeeToInvo(strFeeIDs, 0, ctCurrencyType.Value, nmUSDExchangeRate.Value) Then
            m_strErrorMsg = oInvo.ErrorMessage
            Exit Sub
        End If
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
        oInvo.ISTMSFlag = lTMSFlag
        oInvo.ISWMSFlag = lWMSFlag
        oInvo.ISFMSFlag = lFMSFlag
        oInvo.MakingPersonNo = G_objService.LG_GetParaStr(101)
        oInvo.MakingDate = Now
        If oInvo.SaveToDB() AndAlso oInvo.MakInvoice(strFeeIDs, oInvo.InvoiceID, lCDType) Then lOK = 1 Else m_strErrorMsg = oInvo.ErrorMessage
    End Sub


End Class
