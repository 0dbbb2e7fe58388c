' Builds warehouse fee lines for one pre-out order. MakeFeeOutPreMain reads the order's pre-out
' item details and loads the income or cost fee group for each. For each detail, SubLoadData fills
' a fresh FunMakeFeeBase with its quantities and parties, MakeAutoFee runs, and CopyFeeItems tags
' the results with the in and out keys into oDestFeeList. Afterwards only the highest-priced fee
' with OrderProcessID 3 is kept. All queries go through G_objService, which SetService sets.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports CalvoBex
Imports AWSvcMain
Imports CalvoBex.basConstant
Imports CalvoBex.SysConst


'生成仓库收费项目
Public Class FunMakeFeeFM
    Inherits SysBaseCargo

    Private lObjStatus As SysObjStatusConstants
    Private strErrorMsg As String

    ''' <summary>
    ''' Cleared at the start of MakeFeeOutPreMain and filled by CopyFeeItems.
    ''' </summary>
    Public oDestFeeList As New ArrayList  '结果 SvcOrderFee

#Region "Function"
    ''' <summary>
    ''' Sets G_objService only when the server's database is connected; otherwise returns False.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function


    '-------------------------------------------
    ' Property       : ObjStatus
    '-------------------------------------------
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            If lObjStatus = Value Then Exit Property
            lObjStatus = Value
        End Set
    End Property

    '-----------------------------------------------
    'Property      : ErrorMessage
    'Function      : 返回错误信息。
    '-----------------------------------------------
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

#End Region

    '-----------------------------------------------
    'Method   : MakeFeeOutPreMain
    'Function : MakeFeeOutPreMain
    '-----------------------------------------------
    Public Function MakeFeeOutPreMain(ByVal lKey As Integer, ByVal bIncome As Boolean) As Boolean
        'WMSOutPreItemDtl
        Dim rs As ADODB.Recordset
        Dim strSql As String
        Dim strFeeGrpNo As String
        Dim oRuleList As FunFeeItems
        Dim oFeeSingle As FunMakeFeeBase
        Dim oDestFee As SvcOrderFee

        Dim J As Integer, lKeepID As Integer
        Dim dcTopPrice As Decimal

        oDestFeeList.Clear()

        ' Joins each pre-out item detail through its pallet detail to the stock-in item and
        ' stock-in order. This gives, per detail, the income and cost fee groups, the car type and
        ' the keys that CopyFeeItems stores.
        strSql = "Select WMSOutPreMain.OutFeePayType,WMSOutPreItemDtl.OutPreItemDtlID,WMSInMain.OrderBillID AS InOBLID,WMSOutPreMain.OrderBillID AS OutOBLID,WMSInItem.InMainID,WMSInItem.InItemID,WMSOutPreMain.OutPreMainID,WMSOutPreItem.OutPreItemID,InFeeGrpNo,InCostGrpNo,OutPreMainCarType "
        strSql = strSql & "From WMSOutPreItemDtl,WMSOutPreItem,WMSOutPreMain,WMSInItem,WMSInMain,WMSPalletDtl"
        strSql = strSql & " Where WMSOutPreItemDtl.OutPreItemID=WMSOutPreItem.OutPreItemID And WMSOutPreItem.OutPreMainID=WMSOutPreMain.OutPreMainID "
        strSql = strSql & " And WMSOutPreItemDtl.PrePalletDtlID=WMSPalletDtl.PalletDtlID And WMSPalletDtl.InItemID=WMSInItem.InItemID "
        strSql = strSql & " And WMSInItem.InMainID=WMSInMain.InMainID And WMSOutPreMain.OutPreMainID=" & lKey

        rs = G_objService.DB_ExecSelectSQL(strSql, False)
        While Not rs.EOF

            ' A new rule list and fee maker for each row keep one detail's quantities and fees out
            ' of the next.
            oRuleList = New FunFeeItems
            oFeeSingle = New FunMakeFeeBase
            oFeeSingle.SetService(G_objService)

            strFeeGrpNo = ""
            ' bIncome chooses between InFeeGrpNo and InCostGrpNo; a row with an empty group gets
            ' no fees.
            If bIncome Then
                strFeeGrpNo = G_objService.SB_MyTrim(rs.Fields("InFeeGrpNo").Value)
            Else
                strFeeGrpNo = G_objService.SB_MyTrim(rs.Fields("InCostGrpNo").Value)
            End If
            If strFeeGrpNo.Length > 0 Then
                Dim strTitle As String = ""

                ' The title is set only for income when OutFeePayType is 1.
                If G_objService.SB_MyVal(rs.Fields("OutFeePayType").Value) = 1 And bIncome Then
                    strTitle = "仓库收费"
                End If

                ' Loads input fee type 201 rules for the order's car type; if that load returns
                ' False, it loads the CarType 0 rules instead.
                If Not LoadFrmFeeGrp(G_objService, strFeeGrpNo, oRuleList, 0, strTitle, -1, " And InputFeeType=201 And CarType=" & G_objService.SB_MyVal(rs.Fields("OutPreMainCarType").Value)) Then
                    LoadFrmFeeGrp(G_objService, strFeeGrpNo, oRuleList, 0, strTitle, -1, " And InputFeeType=201 And CarType=0")
                End If

                SubLoadData(G_objService.SB_MyVal(rs.Fields("OutPreItemDtlID").Value), oFeeSingle)

                oFeeSingle.lCarType = G_objService.SB_MyVal(rs.Fields("OutPreMainCarType").Value)
                oFeeSingle.MakeAutoFee(oRuleList)

                CopyFeeItems(oFeeSingle, G_objService.SB_MyVal(rs.Fields("InOBLID").Value), G_objService.SB_MyVal(rs.Fields("InMainID").Value), G_objService.SB_MyVal(rs.Fields("InItemID").Value), G_objService.SB_MyVal(rs.Fields("OutOBLID").Value), G_objService.SB_MyVal(rs.Fields("OutPreMainID").Value), G_objService.SB_MyVal(rs.Fields("OutPreItemDtlID").Value))

            End If


            rs.MoveNext()
        End While
        rs.Close()

        ' Keeps only the highest-priced fee with OrderProcessID 3. dcTopPrice starts at -1 so a
        ' zero price still counts. Because the test is a strict greater-than while scanning from
        ' the end, a tie goes to the highest index: prices 5, 8, 8 at indexes 0, 1, 2 keep index
        ' 2.
        J = 0
        lKeepID = -1
        dcTopPrice = -1

        For J = oDestFeeList.Count - 1 To 0 Step -1
            oDestFee = oDestFeeList.Item(J)

            If oDestFee.OrderProcessID = 3 Then
                If oDestFee.UnitPrice > dcTopPrice Then
                    dcTopPrice = oDestFee.UnitPrice
                    lKeepID = J
                End If
            End If

        Next J

        ' Removing from the end leaves lower indexes unchanged, so lKeepID still points at the
        ' kept fee. With no process-3 fee, lKeepID stays -1 and nothing is removed.
        For J = oDestFeeList.Count - 1 To 0 Step -1
            oDestFee = oDestFeeList.Item(J)

            If oDestFee.OrderProcessID = 3 Then
                If J <> lKeepID Then
                    oDestFeeList.RemoveAt(J)
                End If
            End If

        Next J

        ' Returns True even when no row or no fee was produced.
        Return True

    End Function

    Private Sub SubLoadData(ByVal lOutPreItemDtlID As Integer, ByVal oMakeFee As FunMakeFeeBase)

        ' When no row matches the detail, the fee maker keeps its default values.
        Dim bFind As Boolean
        Dim strSql As String
        Dim rs As ADODB.Recordset

        strSql = "Select PreOutCustomerNo,WMSInMain.FeeObjectNo,WMSOutPreMain.WareHouseNo,OutPreMainCarType,PreItemDtlQty,InItemWeight,InItemVolumn,InItemPCSPerPallet,InQtyPerPackage,OutPreMainFeeWT"
        strSql = strSql & " From WMSOutPreItemDtl,WMSOutPreItem,WMSOutPreMain,WMSInItem,WMSInMain,WMSPalletDtl"
        strSql = strSql & " Where WMSOutPreItemDtl.OutPreItemID=WMSOutPreItem.OutPreItemID And WMSOutPreItem.OutPreMainID=WMSOutPreMain.OutPreMainID "
        strSql = strSql & " And WMSOutPreItemDtl.PrePalletDtlID=WMSPalletDtl.PalletDtlID And WMSPalletDtl.InItemID=WMSInItem.InItemID "
        strSql = strSql & " And WMSInItem.InMainID=WMSInMain.InMainID And WMSOutPreItemDtl.OutPreItemDtlID=" & lOutPreItemDtlID

        rs = G_objService.DB_ExecSelectSQL(strSql, False)


        If Not rs.EOF Then

            oMakeFee.lQuantity = G_objService.SB_MyVal(rs.Fields("PreItemDtlQty").Value)
            ' Weight and volume scale the per-item values by quantity: 4 items at weight 2.5 give
            ' 10.
            oMakeFee.cWeight = oMakeFee.lQuantity * G_objService.SB_MyVal(rs.Fields("InItemWeight").Value)
            oMakeFee.cVolumn = oMakeFee.lQuantity * G_objService.SB_MyVal(rs.Fields("InItemVolumn").Value)

            ' The pallet count rounds up: 25 pieces at 10 per pallet leave remainder 5, so
            ' Int(2.5) + 1 = 3. With 0 or less per pallet the count stays 0.
            If G_objService.SB_MyVal(rs.Fields("InItemPCSPerPallet").Value) > 0 Then
                If oMakeFee.lQuantity Mod rs.Fields("InItemPCSPerPallet").Value = 0 Then
                    oMakeFee.cWMSPalletCount = oMakeFee.lQuantity / G_objService.SB_MyVal(rs.Fields("InItemPCSPerPallet").Value)
                Else
                    oMakeFee.cWMSPalletCount = Int(oMakeFee.lQuantity / G_objService.SB_MyVal(rs.Fields("InItemPCSPerPallet").Value)) + 1
                End If

            End If

            ' The package count rounds up the same way from InQtyPerPackage.
            If G_objService.SB_MyVal(rs.Fields("InQtyPerPackage").Value) > 0 Then
                If oMakeFee.lQuantity Mod rs.Fields("InQtyPerPackage").Value = 0 Then
                    oMakeFee.cWMSPkgQty = oMakeFee.lQuantity / G_objService.SB_MyVal(rs.Fields("InQtyPerPackage").Value)
                Else
                    oMakeFee.cWMSPkgQty = Int(oMakeFee.lQuantity / G_objService.SB_MyVal(rs.Fields("InQtyPerPackage").Value)) + 1
                End If
            End If

            oMakeFee.lCarType = G_objService.SB_MyVal(rs.Fields("OutPreMainCarType").Value)
            oMakeFee.strCustomerNo = G_objService.SB_MyTrim(rs.Fields("PreOutCustomerNo").Value)
            oMakeFee.strFeeObjectNo = G_objService.SB_MyTrim(rs.Fields("FeeObjectNo").Value)
            oMakeFee.strStockCompanyNo = G_objService.SB_MyTrim(rs.Fields("WareHouseNo").Value)


            bFind = True

        End If
        rs.Close()

    End Sub

    Private Sub CopyFeeItems(ByVal oMakeFee As FunMakeFeeBase, ByVal lInOBLID As Integer, ByVal lInMainID As Integer, ByVal lInItemID As Integer, ByVal lOutOBLID As Integer, ByVal lOutPreMainID As Integer, ByVal lOutPreItemDtlID As Integer)

        ' Stamps each fee with the stock-in main ID, puts the stock-in item ID in Out1ID, the
        ' stock-in order bill in Out2ID, the pre-out order ID in OutPreMainID and the detail ID in
        ' Out3ID, then appends it to this class's list.
        Dim J As Integer, oDestFee As SvcOrderFee
        For J = 0 To oMakeFee.oDestFeeList.Count - 1
            oDestFee = oMakeFee.oDestFeeList.Item(J)
            oDestFee.InMainID = lInMainID
            oDestFee.Out1ID = lInItemID
            oDestFee.Out2ID = lInOBLID
            oDestFee.OutPreMainID = lOutPreMainID
            oDestFee.Out3ID = lOutPreItemDtlID
            oDestFeeList.Add(oDestFee)
        Next

    End Sub


End Class
