Imports CalvoBex
Imports CalvoBex.SvcCore
Imports LanleTec
Imports Fennoza.AWFinMain
Imports Fennoza.AWTruckMain



''' <summary>
''' Web Forms page behind a single master bill. Every request rebuilds the house-bill share list.
''' Only the first load pre-fills the fee grid. On save, each grid row is written once per house
''' bill.
''' </summary>
Public Class SvcFeeQuickMBL
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Supplies the fee items of a standard fee group. It must be given the service object before
    ''' LoadFromFeeGroup is called.
    ''' </summary>
    Dim oMakeFee As New FunMakeFee
    Dim oShared As New FeeShared
    ''' <summary>
    ''' House bills of the master bill, each with its SharedRate. Page_Load refills it on every
    ''' request, postbacks included. SaveFeeToDB relies on this, because Load runs before the
    ''' ServerClick handler.
    ''' </summary>
    Dim oList As New List(Of SvcShared)

    ''' <summary>
    ''' Master bill id read from the OBLID query value. Both the share lookup and every saved fee
    ''' use it.
    ''' </summary>
    Dim lOrderBillID As Integer


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        lOrderBillID = G_objService.SB_MyVal(Request("OBLID"))
        Dim rs As ADODB.Recordset
        Dim strErr As String
        strErr = ""
        ' Fills oList before anything else. The note text and SaveFeeToDB both depend on it. Any
        ' error text comes back in strErr and is kept as the page error message.
        Call oShared.OrderBillCostShared(lOrderBillID, oList, strErr)
        If strErr <> "" Then
            m_strErrorMsg = strErr
        End If

        Dim sNote As String = ""
        ' Builds one line per house bill. Weight is rounded to 2 places, and volume and CW to 3.
        ' The share is shown as a percentage, so a SharedRate of 0.3333 prints as 33.33%.
        For Each Item As SvcShared In oList
            sNote = sNote & "JOB单编号:" + Item.Code.Trim + " 件数:" + CStr(Item.Quantity) + " 重量:" + CStr(Math.Round(Item.Weight, 2)) + " 体积:" + CStr(Math.Round(Item.Volumn, 3)) + " CW:" + CStr(Math.Round(Item.FeeWeight, 3)) + " 分单占比:" + CStr(Math.Round(Item.SharedRate * 100, 2)) + "%" + vbCrLf
        Next
        txtNote.Value = sNote

        ' The grid is pre-filled only on the first GET, so edits made before a postback are not
        ' overwritten.
        If IsPostBack = False Then
            Call oMakeFee.SetService(G_objService)
            Me.CtlGridEdit1.ClearGridCtl(0)
            Call oMakeFee.LoadFromFeeGroup("018", 0, lOrderBillID, 1)

            ' Takes OPSessionNo from any one house bill of this master bill and uses it as the
            ' cost center for every row. It stays empty when there are no house bills or the query
            ' returns nothing.
            Dim sql = "select top 1 OPSessionNo from SvcHBill where OrderBillID =" & lOrderBillID
            Dim tab = G_objService.DB_ExecSelectSQLTable(sql, False)
            Dim costcenter As String = ""
            If tab IsNot Nothing Then
                If tab.Rows.Count > 0 Then
                    costcenter = tab.Rows(0).Item(0).ToString
                End If
            End If
            Dim UnitSum, ExchRate, UnitPrice As Decimal
            For I As Integer = 0 To oMakeFee.PriceFeeItems.Count - 1
                ExchRate = 1
                UnitPrice = 0
                UnitSum = 0
                Dim FeeAmount As Decimal
                FeeAmount = 0
                Me.CtlGridEdit1.AddRow()
                UnitPrice = oMakeFee.PriceFeeItems(I).UnitPrice
                ' Each fee's own currency is converted with a rate looked up for this master bill.
                ExchRate = Me.getExchRate(lOrderBillID, oMakeFee.PriceFeeItems(I).CurrencyType)
                UnitSum = GetUnit(oMakeFee.PriceFeeItems(I).UnitType)
                ' Example: Unit 2 at UnitPrice 50 with ExchRate 7 gives a FeeAmount of 700. This
                ' total is for the whole master bill; it is split only on save.
                FeeAmount = oMakeFee.PriceFeeItems(I).Unit * UnitPrice * ExchRate
                Me.CtlGridEdit1.CellData(I, Me.CtlGridEdit1.CvtColNameToIdx("FeeObjectNo")) = oMakeFee.PriceFeeItems(I).FeeObjectNo
                Me.CtlGridEdit1.CellData(I, Me.CtlGridEdit1.CvtColNameToIdx("FeeTypeNo")) = oMakeFee.PriceFeeItems(I).FeeTypeNo
                Me.CtlGridEdit1.CellData(I, Me.CtlGridEdit1.CvtColNameToIdx("UnitPrice")) = UnitPrice
                Me.CtlGridEdit1.CellData(I, Me.CtlGridEdit1.CvtColNameToIdx("CurrencyType")) = oMakeFee.PriceFeeItems(I).CurrencyType
                Me.CtlGridEdit1.CellData(I, Me.CtlGridEdit1.CvtColNameToIdx("ExchangeRate")) = ExchRate
                Me.CtlGridEdit1.CellData(I, Me.CtlGridEdit1.CvtColNameToIdx("Unit")) = oMakeFee.PriceFeeItems(I).Unit
                Me.CtlGridEdit1.CellData(I, Me.CtlGridEdit1.CvtColNameToIdx("FeeAmount")) = FeeAmount
                Me.CtlGridEdit1.CellData(I, Me.CtlGridEdit1.CvtColNameToIdx("CreditDebitType")) = oMakeFee.PriceFeeItems(I).CreditDebitType
                Me.CtlGridEdit1.CellData(I, Me.CtlGridEdit1.CvtColNameToIdx("AccountType")) = oMakeFee.PriceFeeItems(I).AccountType
                Me.CtlGridEdit1.CellData(I, Me.CtlGridEdit1.CvtColNameToIdx("FeeNote")) = oMakeFee.PriceFeeItems(I).FeeNote
                Me.CtlGridEdit1.CellData(I, Me.CtlGridEdit1.CvtColNameToIdx("TaxAmount")) = oMakeFee.PriceFeeItems(I).TaxAmount
                Me.CtlGridEdit1.CellData(I, Me.CtlGridEdit1.CvtColNameToIdx("Costcenter")) = costcenter
            Next
        End If

        ' The column indexes are written into the client handler, so the browser script can find
        ' the price, unit and amount cells of the edited row by position.
        Dim sScript As String = "onkeyup|OnGridTotalFee(%ROW%," & Me.CtlGridEdit1.CvtColNameToIdx("UnitPrice") & "," & Me.CtlGridEdit1.CvtColNameToIdx("Unit") & "," & Me.CtlGridEdit1.CvtColNameToIdx("FeeAmount") & ")"
        Me.CtlGridEdit1.ColAttScript(Me.CtlGridEdit1.CvtColNameToIdx("UnitPrice")) = sScript
        Me.CtlGridEdit1.ColAttScript(Me.CtlGridEdit1.CvtColNameToIdx("Unit")) = sScript

        ' Changing a row's currency calls a client function that receives the currency and
        ' exchange-rate column positions.
        Dim sScript1 = "onchange|GetExchRate(%ROW%," & Me.CtlGridEdit1.CvtColNameToIdx("CurrencyType") & "," & Me.CtlGridEdit1.CvtColNameToIdx("ExchangeRate") & ")"
        Me.CtlGridEdit1.ColAttScript(Me.CtlGridEdit1.CvtColNameToIdx("CurrencyType")) = sScript1

        Me.CtlGridEdit1.NewRowCount = 5

        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
        Dim userSql As String
        ' Single quotes in the login value are doubled before it is placed inside the SQL string
        ' literal.
        userSql = " select UserGroupNo from SysSetUserGroup where EmployeeNo ='" + Replace(G_objService.LG_GetParaStr(101), "'", "''") + "' "
        rs = G_objService.DB_ExecSelectSQL(userSql, False)
        ' Only the first returned group row is checked; if that group matches, the form is locked.
        If rs.EOF = False Then
            If G_objService.SB_MyVal(rs.Fields("UserGroupNo").Value) = 38 Then
                Call PageLockForm()
            End If
        End If
        rs.Close()

    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles BtnSave.ServerClick
        Call SaveFeeToDB()
    End Sub

    ''' <summary>
    ''' Walks every grid row and writes one fee record per house bill. Fees with no house bills in
    ''' oList produce no records.
    ''' </summary>
    Private Sub SaveFeeToDB()
        Dim objFee As New FinFee
        Call objFee.SetService(G_objService)

        Dim I As Integer
        For I = 0 To Me.CtlGridEdit1.Rows - 1
            ' Column 0 holds the id of an existing fee. A positive id reloads that fee, and
            ' anything else starts from cleared data.
            If G_objService.SB_MyVal(Me.CtlGridEdit1.CellData(I, 0)) > 0 Then
                Call objFee.LoadFromDB(Me.CtlGridEdit1.CellData(I, 0))
            Else
                Call objFee.ClearData()
            End If
            objFee.Obj_Acc.OrderBillID = Me.lOrderBillID
            ' Each field is copied only when the grid has that column, so a missing column keeps
            ' the loaded or cleared value.
            If Me.CtlGridEdit1.CvtColNameToIdx("FeeObjectNo") >= 0 Then
                objFee.Obj_Acc.FeeObjectNo = Me.CtlGridEdit1.CellData(I, Me.CtlGridEdit1.CvtColNameToIdx("FeeObjectNo"))
            End If

            If Me.CtlGridEdit1.CvtColNameToIdx("FeeTypeNo") >= 0 Then
                objFee.Obj_Acc.FeeTypeNo = Me.CtlGridEdit1.CellData(I, Me.CtlGridEdit1.CvtColNameToIdx("FeeTypeNo"))
            End If

            If Me.CtlGridEdit1.CvtColNameToIdx("UnitPrice") >= 0 Then
                objFee.Obj_Acc.UnitPrice = Me.CtlGridEdit1.CellData(I, Me.CtlGridEdit1.CvtColNameToIdx("UnitPrice"))
            End If

            Dim FeeAmount As Decimal
            FeeAmount = 0
            Dim FinUnit As Decimal = 0
            If Me.CtlGridEdit1.CvtColNameToIdx("Unit") >= 0 Then
                ' Unit is set to 1 here, but inside the house-bill loop it is replaced by the
                ' split unit count held in FinUnit.
                objFee.Obj_Acc.Unit = 1
                FinUnit = CDec(G_objService.SB_MyVal(Me.CtlGridEdit1.CellData(I, Me.CtlGridEdit1.CvtColNameToIdx("Unit"))))
            End If
            If Me.CtlGridEdit1.CvtColNameToIdx("FeeAmount") >= 0 Then
                FeeAmount = Me.CtlGridEdit1.CellData(I, Me.CtlGridEdit1.CvtColNameToIdx("FeeAmount"))
            End If

            If Me.CtlGridEdit1.CvtColNameToIdx("CurrencyType") >= 0 Then
                objFee.Obj_Acc.CurrencyType = Me.CtlGridEdit1.CellData(I, Me.CtlGridEdit1.CvtColNameToIdx("CurrencyType"))
            End If

            If Me.CtlGridEdit1.CvtColNameToIdx("CreditDebitType") >= 0 Then
                objFee.Obj_Acc.CreditDebitType = Me.CtlGridEdit1.CellData(I, Me.CtlGridEdit1.CvtColNameToIdx("CreditDebitType"))
            End If

            If Me.CtlGridEdit1.CvtColNameToIdx("AccountType") >= 0 Then
                objFee.Obj_Acc.AccountType = Me.CtlGridEdit1.CellData(I, Me.CtlGridEdit1.CvtColNameToIdx("AccountType"))
            End If

            If Me.CtlGridEdit1.CvtColNameToIdx("FeeNote") >= 0 Then
                objFee.Obj_Acc.AccountNote = Me.CtlGridEdit1.CellData(I, Me.CtlGridEdit1.CvtColNameToIdx("FeeNote"))
            End If

            If Me.CtlGridEdit1.CvtColNameToIdx("InnerFeeType") >= 0 Then
                objFee.Obj_Acc.InnerFeeType = Me.CtlGridEdit1.CellData(I, Me.CtlGridEdit1.CvtColNameToIdx("InnerFeeType"))
            End If

            If Me.CtlGridEdit1.CvtColNameToIdx("TaxAmount") >= 0 Then
                objFee.Obj_Acc.TaxAmount = Me.CtlGridEdit1.CellData(I, Me.CtlGridEdit1.CvtColNameToIdx("TaxAmount"))
            End If
            If Me.CtlGridEdit1.CvtColNameToIdx("UnitType") >= 0 Then
                objFee.Obj_Acc.UnitType = Me.CtlGridEdit1.CellData(I, Me.CtlGridEdit1.CvtColNameToIdx("UnitType"))
            End If

            If Me.CtlGridEdit1.CvtColNameToIdx("ExchangeRate") >= 0 Then
                objFee.Obj_Acc.ExchangeRate = Me.CtlGridEdit1.CellData(I, Me.CtlGridEdit1.CvtColNameToIdx("ExchangeRate"))
            End If

            ' Department and maker come from the login parameters, and the making time is the
            ' moment of save.
            objFee.Obj_Acc.DepartmentNo = G_objService.LG_GetParaStr(100)
            objFee.Obj_Acc.MakingDate = Now()
            objFee.Obj_Acc.MakingPersonNo = G_objService.LG_GetParaStr(101)
            Dim totalFeeAmount As Decimal
            ' totalFeeAmount starts at the full row amount, and each house bill's share is
            ' subtracted from it.
            totalFeeAmount = FeeAmount
            For idx = 0 To Me.oList.Count - 1
                Dim obill = Me.oList(idx)
                objFee.Obj_Acc.HBillID = obill.HBillID
                ' Units are split by share with no remainder correction, so their sum may differ
                ' slightly from FinUnit.
                objFee.Obj_Acc.Unit = FinUnit * obill.SharedRate
                ' The same fee object is reused for every house bill. Marking it new makes each
                ' save produce a separate record instead of updating the last one.
                objFee.ObjStatus = SysConst.SysObjStatusConstants.STS_NEW
                objFee.Obj_Acc.TotalFeeAmount = FeeAmount * obill.SharedRate
                totalFeeAmount = totalFeeAmount - objFee.Obj_Acc.TotalFeeAmount
                ' The last house bill absorbs what the shares left over. Example: FeeAmount 100
                ' with three shares of 0.333 gives 33.3 each, leaving 0.1, so the last one becomes
                ' 33.4 and the parts sum to 100, if amounts are stored as computed.
                If idx = Me.oList.Count - 1 Then
                    objFee.Obj_Acc.TotalFeeAmount = objFee.Obj_Acc.TotalFeeAmount + totalFeeAmount
                End If
                If objFee.Obj_Acc.ObjStatus <> SysConst.SysObjStatusConstants.STS_NEW Then
                    If objFee.SaveToDB = True Then

                    Else
                        m_strErrorMsg = objFee.ErrorMessage
                    End If
                Else
                    ' New records are written only with a non-zero amount and both a fee object
                    ' and a fee type, so blank extra rows are skipped.
                    If objFee.Obj_Acc.TotalFeeAmount <> 0 And Len(objFee.Obj_Acc.FeeObjectNo) > 0 And Len(objFee.Obj_Acc.FeeTypeNo) > 0 Then
                        If objFee.SaveToDB Then

                        Else
                            ' Only the latest failure message is kept, because a later failed save
                            ' replaces an earlier one.
                            m_strErrorMsg = objFee.ErrorMessage
                        End If
                    End If
                End If
            Next

        Next
    End Sub
    '主单费用的汇率: 本位币为1; 主单利润表记有该币种汇率时用之, 否则用系统缺省汇率
    Private Function getExchRate(ByVal lOBLID As Integer, ByVal lCurrType As Integer) As Decimal
        If lCurrType = 0 Then Return 1
        Dim strFields() As String = {"", "USDExchangeRate", "HKDExchangeRate", "EURExchangeRate", "JPYExchangeRate"}
        If lCurrType < strFields.Length Then
            Dim oCmd As New ADODB.Command
            oCmd.ActiveConnection = G_objService.DBConnection
            oCmd.CommandText = "Select " & strFields(lCurrType) & " From SvcOrderBill,SvcOrderProfit Where SvcOrderBill.OrderProfitID=SvcOrderProfit.OrderProfitID And SvcOrderBill.OrderBillID=?"
            oCmd.Parameters.Append(oCmd.CreateParameter("OrderBillID", ADODB.DataTypeEnum.adInteger, , , lOBLID))
            Dim rs As ADODB.Recordset = oCmd.Execute()
            If Not rs.EOF AndAlso G_objService.SB_MyVal(rs.Fields(0).Value) > 0 Then Return G_objService.SB_MyVal(rs.Fields(0).Value)
        End If
        Return G_objService.SV_GetDefTsExchRate(lCurrType)
    End Function

    '主单的计费数量: 各分单合计的重量,体积,计费重,件数; 按票为1
    Private Function GetUnit(ByVal lUnitType As Integer) As Decimal
        If lUnitType = CalvoBex.SysConst.SvcUnitTypeConstants.UnitConst Then Return 1
        Dim dValue As Decimal = 0
        For Each Item As SvcShared In oList
            Select Case lUnitType
                Case CalvoBex.SysConst.SvcUnitTypeConstants.UnitWeight : dValue += Item.Weight
                Case CalvoBex.SysConst.SvcUnitTypeConstants.UnitVolumn : dValue += Item.Volumn
                Case CalvoBex.SysConst.SvcUnitTypeConstants.UnitFeeWeight : dValue += Item.FeeWeight
                Case CalvoBex.SysConst.SvcUnitTypeConstants.UnitQuantity : dValue += Item.Quantity
            End Select
        Next
        Return dValue
    End Function
End Class
