Imports System
Imports Fennoza.AWFinMain

''' <summary>
''' Loads or prepares one pre-received fee and moves it between the page controls and a FinFee
''' object. On the first request a MainKey above zero loads that fee, and any other value fills
''' defaults for a new one from the query string and LG_GetParaStr. ShowFrObj copies the object into
''' the controls, and SaveToObj copies them back; the two must stay field-for-field in step. Every
''' request also wires the client-side calculation hooks and checks the user's group to decide
''' whether the department may be edited.
''' </summary>
Public Class FMSFeePreRec
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' SetService is called before LoadFromDB, since loading depends on the service being set.
    ''' </summary>
    Public oFinFee As New FinFee
    Public lMainKey As Integer
    Public lHBillID As Integer
    Dim lCreditDebitType As Integer
    Dim lAccountType As Integer

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' SB_MyVal turns a missing or non-numeric parameter into a number, so a new fee ends up on
        ' the defaults branch.
        lMainKey = G_objService.SB_MyVal(Request("MainKey"))
        lCreditDebitType = G_objService.SB_MyVal(Request("CreditDebitType"))
        lAccountType = G_objService.SB_MyVal(Request("AccountType"))

        oFinFee.SetService(G_objService)

        ' Postbacks skip both loading and defaults, so the controls keep their posted values.
        If Not IsPostBack Then   '初始化准备数据 
            If lMainKey > 0 Then
                If oFinFee.LoadFromDB(lMainKey) Then
                    ShowFrObj()
                Else
                    ' On a failed load the error is written to the response, and the controls stay
                    ' unfilled.
                    m_strErrorMsg = "Load Data Error!" & oFinFee.ErrorMessage
                    Response.Write(oFinFee.ErrorMessage)
                End If
            Else
                oFinFee.Obj_Fee.FeeMakingDate = Now
                oFinFee.Obj_Fee.FeeMakingPersonNo = G_objService.LG_GetParaStr(101)
                oFinFee.Obj_Acc.DepartmentNo = G_objService.LG_GetParaStr(100)
                oFinFee.Obj_Acc.CreditDebitType = lCreditDebitType
                oFinFee.Obj_Acc.AccountType = lAccountType
                ShowFrObj()
            End If
        Else

        End If
        ' On postbacks oFinFee was neither loaded nor filled here, so this test reads a fresh
        ' object.
        If oFinFee.Obj_Acc.AccountType = 3 Then ctAccountType.Locked = True

        ' AttEvents takes "event|handler"; calculate() and GetExchRate() must exist in the page's
        ' client script.
        nmUnitPrice.AttEvents = "onkeyup|calculate()"
        nmUnit.AttEvents = "onkeyup|calculate()"

        nmTotalFeeAmount.AttEvents = "onchange|GetExchRate()"


        ' Doubling single quotes keeps the value inside the SQL string literal.
        Dim tempsql As String = " select UserGroupNo from SysSetUserGroup where EmployeeNo ='" & Replace(G_objService.LG_GetParaStr(101), "'", "''") & "' "
        Dim tempRs As ADODB.Recordset
        tempRs = G_objService.DB_ExecSelectSQL(tempsql, False)
        ' Only the first returned row is checked.
        If Not tempRs.EOF Then
            If G_objService.SB_MyVal(tempRs.Fields("UserGroupNo").Value) = 39 Then
                mtDepartmentNo.Locked = False
            End If
        End If
        tempRs.Close()

        PrvCheck()
    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        DoSave()

    End Sub
    Private Sub ShowFrObj()
        mtFeeObjectNo.Value = oFinFee.Obj_Acc.FeeObjectNo
        dtFeeMakingDate.Value = oFinFee.Obj_Fee.FeeMakingDate
        mtFeeTypeNo.Value = oFinFee.Obj_Acc.FeeTypeNo
        ctAccountType.Value = oFinFee.Obj_Acc.AccountType
        mtFeeMakingPersonNo.Value = oFinFee.Obj_Fee.FeeMakingPersonNo
        ctCreditDebitType.Value = oFinFee.Obj_Acc.CreditDebitType
        ctTaxRateType.Value = oFinFee.Obj_Acc.TaxRateType
        ' Amounts are shown with their sign flipped; a stored -150 displays as 150.
        nmUnitPrice.Value = oFinFee.Obj_Acc.UnitPrice * -1
        nmUnit.Value = oFinFee.Obj_Acc.Unit
        nmTotalFeeAmount.Value = oFinFee.Obj_Acc.TotalFeeAmount * -1
        ctCurrencyType.Value = oFinFee.Obj_Acc.CurrencyType
        nmExchangeRate.Value = oFinFee.Obj_Acc.ExchangeRate
        txtOrderFeeNote.Value = oFinFee.Obj_Fee.OrderFeeNote
        mtDepartmentNo.Value = oFinFee.Obj_Acc.DepartmentNo
    End Sub

    Private Sub SaveToObj()
        oFinFee.Obj_Acc.FeeObjectNo = mtFeeObjectNo.Value
        oFinFee.Obj_Fee.FeeMakingDate = dtFeeMakingDate.Value
        oFinFee.Obj_Acc.FeeTypeNo = mtFeeTypeNo.Value
        oFinFee.Obj_Acc.AccountType = ctAccountType.Value
        oFinFee.Obj_Fee.FeeMakingPersonNo = mtFeeMakingPersonNo.Value
        oFinFee.Obj_Acc.CreditDebitType = ctCreditDebitType.Value
        oFinFee.Obj_Acc.TaxRateType = ctTaxRateType.Value
        ' Flipping the sign again undoes ShowFrObj, so entering 150 stores -150.
        oFinFee.Obj_Acc.UnitPrice = nmUnitPrice.Value * -1
        oFinFee.Obj_Acc.Unit = nmUnit.Value
        oFinFee.Obj_Acc.TotalFeeAmount = nmTotalFeeAmount.Value * -1
        oFinFee.Obj_Acc.CurrencyType = ctCurrencyType.Value
        oFinFee.Obj_Acc.ExchangeRate = nmExchangeRate.Value
        oFinFee.Obj_Fee.OrderFeeNote = txtOrderFeeNote.Value
        oFinFee.Obj_Acc.DepartmentNo = mtDepartmentNo.Value
    End Sub
    Private Sub PrvCheck()

    End Sub

    Private Function DoSave() As Boolean
        oFinFee.SetService(G_objService)
        If lMainKey > 0 AndAlso Not oFinFee.LoadFromDB(lMainKey) Then
            m_strErrorMsg = "Save Data But Load Error!" & oFinFee.ErrorMessage & "Key=" & lMainKey
            Return False
        End If
        SaveToObj()
        If Not oFinFee.SaveToDB() Then
            m_strErrorMsg = "Save Data Error!" & oFinFee.ErrorMessage
            Return False
        End If
        If lMainKey <= 0 Then PageAfterSaveInit(oFinFee.Obj_Fee.OrderFeeID)
        Return True
    End Function
End Class
