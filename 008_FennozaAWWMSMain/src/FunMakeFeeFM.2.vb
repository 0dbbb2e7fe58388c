' Gathers the fee items for one outbound order into a single list. One joined query links each
' outbound item to its inbound item and headers. Each row's inbound fee or cost group is loaded
' through its own FunMakeFee, and the resulting items are tagged with the inbound and outbound
' IDs. Vehicle items are then pruned by car type and price. SetService must succeed first, because
' the query and every child loader use the shared G_objService.
Option Strict Off
Option Explicit On

Imports ADODB

Public Class FunMakeFeeFM
    Inherits CalvoBex.SysBaseCargo
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    Private strErrorMsg As String


    ''' <summary>
    ''' The service is stored only while its database is connected; otherwise this returns False and
    ''' G_objService is left unchanged.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean

        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
            Exit Function
        End If
        SetService = False
    End Function

    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' This is the accumulator that LoadFromFeeGroupOut clears and refills; PriceFeeItems returns
    ''' this same instance, so callers see the latest load.
    ''' </summary>
    Private oFees As AWSvcMain.FunFeeItems = New AWSvcMain.FunFeeItems
    Public ReadOnly Property PriceFeeItems() As AWSvcMain.FunFeeItems
        Get
            PriceFeeItems = oFees
        End Get
    End Property

    ''' <summary>
    ''' This starts at -1 and is not reset between calls; each row read overwrites it.
    ''' </summary>
    Private lOutMainCarType As Integer = -1

    Public Function LoadFromFeeGroupOut(ByVal lKey As Integer, ByVal bIncome As Boolean, ByVal lLoadType As Integer) As Boolean

        ' Clearing first means items from an earlier call are never mixed with this one.
        oFees.RemoveAll()

        ' Each row pairs one outbound item with its inbound item and both headers, restricted to
        ' the outbound main record lKey.
        Dim rdoTmp As Recordset = _
            G_objService.DB_ExecSelectSQL( _
                "Select WMSInMain.OrderBillID AS InOBLID,WMSOutMain.OrderBillID AS OutOBLID," & "WMSInItem.InMainID,WMSInItem.InItemID,WMSOutMain.OutMainID,WMSOutItem.OutItemID," & "InFeeGrpNo,InCostGrpNo,OutMainCarType " _
                 & "From WMSOutItem,WMSOutMain,WMSInItem,WMSInMain " _
                 & "Where WMSOutItem.OutMainID=WMSOutMain.OutMainID And WMSOutItem.InItemID=WMSInItem.InItemID And WMSInItem.InMainID=WMSInMain.InMainID " _
                 & "And WMSOutMain.OutMainID=" & lKey, False)


        Dim lNo As Integer
        Dim oMakeFee As FunMakeFee
        Try
        Do While Not rdoTmp.EOF

            lNo = G_objService.SB_MyVal(rdoTmp.Fields("OutItemID").Value)
            ' The value from the last row read is the one used by the vehicle pruning below.
            lOutMainCarType = G_objService.SB_MyVal(rdoTmp.Fields("OutMainCarType").Value)

            ' Income loads use the inbound fee group; otherwise the inbound cost group is used.
            If bIncome Then
                oMakeFee = New FunMakeFee
                oMakeFee.SetService(G_objService)
                Dim sTmp As String
                If bIncome Then
                    sTmp = G_objService.SB_MyTrim(rdoTmp.Fields("InFeeGrpNo").Value)
                Else
                    sTmp = G_objService.SB_MyTrim(rdoTmp.Fields("InCostGrpNo").Value)
                End If
                ' A fresh loader per row is keyed by the outbound item ID, and its items are
                ' copied only when the load reports success.
                If oMakeFee.LoadFromFeeGroup(sTmp, _
                    21, lNo, 0) Then
                    CopyFeeItems(oMakeFee, _
                        G_objService.SB_MyVal(rdoTmp.Fields("InOBLID").Value), _
                        G_objService.SB_MyVal(rdoTmp.Fields("InMainID").Value), _
                        G_objService.SB_MyVal(rdoTmp.Fields("InItemID").Value), _
                        G_objService.SB_MyVal(rdoTmp.Fields("OutOBLID").Value), _
                        G_objService.SB_MyVal(rdoTmp.Fields("OutMainID").Value), _
                        G_objService.SB_MyVal(rdoTmp.Fields("OutItemID").Value))
                End If
            Else
                oMakeFee = New FunMakeFee
                oMakeFee.SetService(G_objService)
                If oMakeFee.LoadFromFeeGroup(G_objService.SB_MyTrim(rdoTmp.Fields("InCostGrpNo").Value), _
                        21, lNo, 0) Then
                    CopyFeeItems(oMakeFee, _
                        G_objService.SB_MyVal(rdoTmp.Fields("InOBLID").Value), _
                        G_objService.SB_MyVal(rdoTmp.Fields("InMainID").Value), _
                        G_objService.SB_MyVal(rdoTmp.Fields("InItemID").Value), _
                        G_objService.SB_MyVal(rdoTmp.Fields("OutOBLID").Value), _
                        G_objService.SB_MyVal(rdoTmp.Fields("OutMainID").Value), _
                        G_objService.SB_MyVal(rdoTmp.Fields("OutItemID").Value))
                End If
            End If

            rdoTmp.MoveNext()

        Loop
        Finally
            ' The recordset is closed even if a child load throws.
            rdoTmp.Close()
        End Try

        '//取最高价
        Dim dcTmp As Decimal = -1
        ' The loop walks backwards so Remove does not shift unvisited indexes. For example,
        ' vehicle items of type 50/300, 51/200 and 51/250 with car type 51 leave 200 and 250, and
        ' dcTmp becomes 250.
        For I As Integer = oFees.Count - 1 To 0 Step -1
            If oFees(I).UnitType >= 50 Then '//车辆项目
                If oFees(I).UnitType <> lOutMainCarType Then
                    oFees.Remove(I)

                ElseIf oFees(I).UnitPrice > dcTmp Then
                    dcTmp = oFees(I).UnitPrice
                End If
            End If
        Next I

        ' Continuing the example, the 200 item is dropped and every item priced at the maximum
        ' stays. If no vehicle item matched, dcTmp stays -1 and nothing is removed.
        For I As Integer = oFees.Count - 1 To 0 Step -1
            If oFees(I).UnitType >= 50 And oFees(I).UnitPrice < dcTmp Then
                oFees.Remove(I)
            End If
        Next

        ' The result is True even when the query returned no rows.
        Return True

    End Function

    ''' <summary>
    ''' Out1ID to Out3ID receive the inbound bill, main and item IDs, and Out4ID to Out6ID the
    ''' outbound ones, before each item is appended to oFees.
    ''' </summary>
    Private Sub CopyFeeItems(ByVal oMakeFee As FunMakeFee, ByVal lInOBLID As Integer, ByVal lInMainID As Integer, ByVal lInItemID As Integer, ByVal lOutOBLID As Integer, ByVal lOutMainID As Integer, ByVal lOutItemID As Integer)

        For I As Integer = 0 To oMakeFee.PriceFeeItems.Count - 1

            oMakeFee.PriceFeeItems(I).Out1ID = lInOBLID
            oMakeFee.PriceFeeItems(I).Out2ID = lInMainID
            oMakeFee.PriceFeeItems(I).Out3ID = lInItemID

            oMakeFee.PriceFeeItems(I).Out4ID = lOutOBLID
            oMakeFee.PriceFeeItems(I).Out5ID = lOutMainID
            oMakeFee.PriceFeeItems(I).Out6ID = lOutItemID

            oFees.Add(oMakeFee.PriceFeeItems(I))
        Next I

    End Sub

End Class
