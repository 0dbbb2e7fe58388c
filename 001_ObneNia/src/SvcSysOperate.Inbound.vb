Imports System.Xml
Imports ADODB

Imports APToolDLL
Imports AWBaseClass

Imports CalvoBex
Imports AWSysPrevlige
Imports AWSysScript
Imports DorneZo
Imports AWTruckMain

Partial Public Class SvcSysOperate
    Inherits WelraVio.SysPageBase

    Private Function InMainConfirm(ByRef oXMLPara As XmlDocument, ByRef oRootPara As XmlElement, _
                                  ByRef oXMLRet As XmlDocument, ByRef oRootRet As XmlElement) As Boolean

        Dim nI As Integer
        Dim nID As Integer
        Dim oInMain As New Fennoza.AWWMSMain.WMSInMain
        Dim strIDs As String

        ' For "12,15", SB_SeperateGetCount gives 2 and SB_SeperateGetItem gives 12 and then 15. An
        ' empty list leaves the function at its default False with no message.
        strIDs = G_objService.SB_MyTrim(GetOtherPara(oXMLPara, oRootPara, 1))
        If strIDs = "" Then
            Exit Function
        End If
        ' One WMSInMain instance serves every ID. LoadFromDB refills it on each pass, so it needs
        ' the service only once.
        oInMain.SetService(G_objService)

        For nI = 1 To G_objService.SB_SeperateGetCount(strIDs, ",")
            nID = G_objService.SB_SeperateGetItem(strIDs, nI, ",")

            If oInMain.LoadFromDB(nID) = True Then
                ' CommitFlag 1 is the committed state written by InMainCommit, so confirmation
                ' follows a commit.
                If oInMain.CommitFlag = 1 Then
                    If oInMain.MakeInConfirm(nID, "") = False Then
                        m_strErrorMsg = oInMain.ErrorMessage
                        Exit Function
                    End If
                Else
                    ' Only the return XML is marked here. m_strErrorMsg is untouched and the
                    ' remaining IDs are still processed.
                    GetXmlRetBase(oXMLRet, oRootRet, False, "该订单未确认收货")
                    InMainConfirm = False
                End If
            Else
                m_strErrorMsg = oInMain.ErrorMessage
                Exit Function
            End If
        Next
        InMainConfirm = True
    End Function
    ''' <summary>
    ''' Cancels the receipt confirmation for each ID in parameter 1. Unlike InMainConfirm, it
    ''' neither loads the order nor checks CommitFlag, so MakeInConfirmCancel alone decides whether
    ''' an ID is accepted. The first failure stops the loop with that object's ErrorMessage.
    ''' </summary>
    Private Function InMainCancelConfirm(ByRef oXMLPara As XmlDocument, ByRef oRootPara As XmlElement, _
                                 ByRef oXMLRet As XmlDocument, ByRef oRootRet As XmlElement) As Boolean

        Dim nI As Integer
        Dim nID As Integer
        Dim oInMain As New Fennoza.AWWMSMain.WMSInMain
        Dim strIDs As String

        strIDs = G_objService.SB_MyTrim(GetOtherPara(oXMLPara, oRootPara, 1))
        If strIDs = "" Then
            Exit Function
        End If
        oInMain.SetService(G_objService)

        For nI = 1 To G_objService.SB_SeperateGetCount(strIDs, ",")
            nID = G_objService.SB_SeperateGetItem(strIDs, nI, ",")

            If oInMain.MakeInConfirmCancel(nID) = False Then
                m_strErrorMsg = oInMain.ErrorMessage
                Exit Function
            End If
        Next
        InMainCancelConfirm = True
    End Function
    ''' <summary>
    ''' Marks each listed inbound order as committed by setting CommitFlag from 0 to 1 and stamping
    ''' CommitDate and CommitPersonNo. InMainCancelCommit undoes exactly these three fields. An
    ''' order that is already committed adds a failure to the return XML, but the loop continues and
    ''' the function ends True. Only a failed load stops early.
    ''' </summary>
    Private Function InMainCommit(ByRef oXMLPara As XmlDocument, ByRef oRootPara As XmlElement, _
                                   ByRef oXMLRet As XmlDocument, ByRef oRootRet As XmlElement) As Boolean

        Dim nI As Integer
        Dim nID As Integer
        Dim oInMain As New Fennoza.AWWMSMain.WMSInMain
        Dim strIDs As String

        strIDs = G_objService.SB_MyTrim(GetOtherPara(oXMLPara, oRootPara, 1))
        If strIDs = "" Then
            Exit Function
        End If

        For nI = 1 To G_objService.SB_SeperateGetCount(strIDs, ",")
            nID = G_objService.SB_SeperateGetItem(strIDs, nI, ",")

            ' SetService is called on every pass here, while InMainConfirm calls it once before
            ' its loop. Either way it precedes LoadFromDB.
            oInMain.SetService(G_objService)
            If oInMain.LoadFromDB(nID) = True Then
                If oInMain.CommitFlag = 0 Then
                    oInMain.CommitFlag = 1
                    oInMain.CommitDate = Now
                    oInMain.CommitPersonNo = G_objService.LG_GetParaStr(101)
                    oInMain.SaveToDB(-1)
                Else
                    ' CommitFlag is not 0, so the order counts as already committed and none of
                    ' its fields are rewritten.
                    GetXmlRetBase(oXMLRet, oRootRet, False, "该订单已确认收货")
                    InMainCommit = False
                End If
            Else
                m_strErrorMsg = oInMain.ErrorMessage
                Exit Function
            End If
        Next
        InMainCommit = True
    End Function
    ''' <summary>
    ''' Reverses InMainCommit for each listed order. It sets CommitFlag back to 0, CommitDate to
    ''' 1900-01-01 and clears CommitPersonNo. An order that is not committed only sets m_strErrorMsg
    ''' and the loop continues, so the function still returns True. A failed load returns False at
    ''' once.
    ''' </summary>
    Private Function InMainCancelCommit(ByRef oXMLPara As XmlDocument, ByRef oRootPara As XmlElement, _
                                  ByRef oXMLRet As XmlDocument, ByRef oRootRet As XmlElement) As Boolean

        Dim nI As Integer
        Dim nID As Integer
        Dim oInMain As New Fennoza.AWWMSMain.WMSInMain
        Dim strIDs As String

        strIDs = G_objService.SB_MyTrim(GetOtherPara(oXMLPara, oRootPara, 1))
        If strIDs = "" Then
            Exit Function
        End If

        For nI = 1 To G_objService.SB_SeperateGetCount(strIDs, ",")
            nID = G_objService.SB_SeperateGetItem(strIDs, nI, ",")

            oInMain.SetService(G_objService)
            If oInMain.LoadFromDB(nID) = True Then
                If oInMain.CommitFlag = 1 Then
                    oInMain.CommitFlag = 0
                    oInMain.CommitDate = CDate("1900-01-01")
                    oInMain.CommitPersonNo = ""
                    oInMain.SaveToDB(-1)
                Else
                    m_strErrorMsg = "该订单已取消收货"
                End If

            Else
                m_strErrorMsg = oInMain.ErrorMessage
                Exit Function
            End If
        Next
        InMainCancelCommit = True
    End Function

    Private Function InItemAdd(ByRef oXMLPara As XmlDocument, ByRef oRootPara As XmlElement, _
                                               ByRef oXMLRet As XmlDocument, ByRef oRootRet As XmlElement) As Boolean

    End Function

    ''' <summary>
    ''' Allocates a quantity of stock to an outbound plan line through MakeItemAllocatePalletDtl.
    ''' Parameters are read by position: 1 is the item ID, 2 is nID, 3 is the pallet number and 4 is
    ''' the planned quantity.
    ''' </summary>
    Private Function PalletDtlAdd(ByRef oXMLPara As XmlDocument, ByRef oRootPara As XmlElement, _
                               ByRef oXMLRet As XmlDocument, ByRef oRootRet As XmlElement) As Boolean

        Dim nID As Integer
        Dim strPalletNo As String
        Dim nItemID As Integer
        Dim nPlanQty As Decimal
        Dim oOutPreItem As Fennoza.AWWMSMain.WMSOutPreItem
        oOutPreItem = New Fennoza.AWWMSMain.WMSOutPreItem

        nItemID = G_objService.SB_MyVal(GetOtherPara(oXMLPara, oRootPara, 1))
        nID = G_objService.SB_MyVal(GetOtherPara(oXMLPara, oRootPara, 2))
        strPalletNo = G_objService.SB_MyVal(GetOtherPara(oXMLPara, oRootPara, 3))
        nPlanQty = G_objService.SB_MyVal(GetOtherPara(oXMLPara, oRootPara, 4))
        ' Only negative values are rejected. Zero and empty parameters, which SB_MyVal turns into
        ' numbers, pass this check.
        If nID < 0 Or CDbl(strPalletNo) < 0 Or nItemID < 0 Then

            m_strErrorMsg = "数据错误"
            Return False
        End If

        oOutPreItem.SetService(G_objService)
        ' The True result comes straight from the allocation call. On failure the plan item's own
        ' ErrorMessage becomes the service error.
        If oOutPreItem.MakeItemAllocatePalletDtl(nID, nItemID, nPlanQty, -1, -1, True) = True Then
            Return True
        Else
            m_strErrorMsg = oOutPreItem.ErrorMessage
            Return False
        End If

    End Function
    ''' <summary>
    ''' Runs WMSOutPreItem.CheckTotal on every line of the outbound plan whose main ID is parameter
    ''' 1. The line IDs are read from WMSOutPreItem and handed one at a time to the same object.
    ''' </summary>
    Private Function CheckTotal(ByRef oXMLPara As XmlDocument, ByRef oRootPara As XmlElement, _
                                 ByRef oXMLRet As XmlDocument, ByRef oRootRet As XmlElement) As Boolean
        Dim recSel As ADODB.Recordset
        Dim oItem As Fennoza.AWWMSMain.WMSOutPreItem
        Dim strMainID As String

        oItem = New Fennoza.AWWMSMain.WMSOutPreItem

        oItem.SetService(G_objService)
        strMainID = G_objService.SB_MyVal(GetOtherPara(oXMLPara, oRootPara, 1))
        ' The main ID comes from SB_MyVal and is placed inside quotes, so the database compares
        ' OutPreMainID with a text literal.
        recSel = G_objService.DB_ExecSelectSQL("Select OutPreItemID from WMSOutPreItem where OutPreMainID='" & strMainID & "' ", False)
        While recSel.EOF = False
            oItem.CheckTotal(G_objService.SB_MyVal(recSel.Fields("OutPreItemID").Value))
            recSel.MoveNext()
        End While
        CheckTotal = True
    End Function
    ''' <summary>
    ''' Auto-allocates stock to the single outbound plan line whose ID is parameter 1. An ID of 0 or
    ''' less returns False without setting m_strErrorMsg.
    ''' </summary>
    Private Function InItemAutoAdd(ByRef oXMLPara As XmlDocument, ByRef oRootPara As XmlElement, _
                            ByRef oXMLRet As XmlDocument, ByRef oRootRet As XmlElement) As Boolean
        Dim nID As Integer
        Dim oOutPreItem As Fennoza.AWWMSMain.WMSOutPreItem
        oOutPreItem = New Fennoza.AWWMSMain.WMSOutPreItem
        oOutPreItem.SetService(G_objService)
        nID = G_objService.SB_MyVal(GetOtherPara(oXMLPara, oRootPara, 1))
        If nID <= 0 Then
            InItemAutoAdd = False
        Else

            ' The leading 0 and the two empty strings are passed unchanged for every line, here
            ' and in both allocate-all methods.
            If oOutPreItem.MakeItemAllocateAuto(0, nID, "", "") Then
                InItemAutoAdd = True
            Else
                m_strErrorMsg = oOutPreItem.ErrorMessage
                InItemAutoAdd = False
            End If
            ' CheckTotal runs whether or not allocation succeeded, so the line's totals are
            ' recalculated even after a failed attempt.
            oOutPreItem.CheckTotal(nID)
            InItemAutoAdd = InItemAutoAdd
        End If
    End Function
    ''' <summary>
    ''' Auto-allocates every line of the outbound plan in parameter 1, then runs CheckTotal on each.
    ''' The plan header must load, otherwise the result is False. Each line's result overwrites the
    ''' last, so the return value reflects only the final line. For example, if line A fails and
    ''' line B succeeds, the method returns True while m_strErrorMsg still holds A's error. A plan
    ''' with no lines returns the default False.
    ''' </summary>
    Private Function InItemAutoAddAll(ByRef oXMLPara As XmlDocument, ByRef oRootPara As XmlElement, _
                                      ByRef oXMLRet As XmlDocument, ByRef oRootRet As XmlElement) As Boolean
        Dim nID As Integer
        Dim oOutPreMain As Fennoza.AWWMSMain.WMSOutPreMain
        Dim oOutPreItem As Fennoza.AWWMSMain.WMSOutPreItem
        Dim recSel As ADODB.Recordset
        Dim sSQL As String
        oOutPreMain = New Fennoza.AWWMSMain.WMSOutPreMain
        oOutPreItem = New Fennoza.AWWMSMain.WMSOutPreItem
        oOutPreMain.SetService(G_objService)
        oOutPreItem.SetService(G_objService)
        nID = G_objService.SB_MyVal(GetOtherPara(oXMLPara, oRootPara, 1))
        If oOutPreMain.LoadFromDB(nID) = False Then
            InItemAutoAddAll = False
            Exit Function
        Else
            sSQL = "SELECT OutPreItemID FROM WMSOutPreItem WHERE OutPreMainID=" & nID
            recSel = G_objService.DB_ExecSelectSQL(sSQL, False)
            While recSel.EOF = False
                ' A failed line does not stop the loop, so later lines are still allocated.
                If oOutPreItem.MakeItemAllocateAuto(0, Val(G_objService.SB_MyVal(recSel.Fields("OutPreItemID").Value)), "", "") Then
                    InItemAutoAddAll = True
                Else
                    m_strErrorMsg = oOutPreItem.ErrorMessage
                    InItemAutoAddAll = False
                End If
                oOutPreItem.CheckTotal(recSel.Fields("OutPreItemID").Value)
                recSel.MoveNext()
            End While
            InItemAutoAddAll = InItemAutoAddAll
            Exit Function
        End If

    End Function

    ''' <summary>
    ''' Turns one inbound order into an outbound plan and then an outbound record. It copies the
    ''' order header into a new WMSOutPreMain and each inbound line into a WMSOutPreItem carrying
    ''' its remaining stock. It then auto-allocates the plan, runs the readiness checks and calls
    ''' MakeToOutMain. On success the return XML carries the new OutMainID as "MainID".
    ''' </summary>
    Private Function InMainOut(ByRef oXMLPara As XmlDocument, ByRef oRootPara As XmlElement, _
                              ByRef oXMLRet As XmlDocument, ByRef oRootRet As XmlElement) As Boolean

        Dim nID As Integer                       ''入库MainID
        Dim recSel As ADODB.Recordset            ''主记录集
        Dim recSel1 As ADODB.Recordset           ''从记录集
        Dim sSQL As String                       ''主sql
        Dim sSQL1 As String                      ''从sql
        Dim lID As Integer
        Dim oOutPreMain As Fennoza.AWWMSMain.WMSOutPreMain
        Dim oOutPreItem As Fennoza.AWWMSMain.WMSOutPreItem
        Dim nRealQty As Decimal
        Dim nPackageQty As Decimal
        Dim nItemQty As Decimal


        nID = G_objService.SB_MyVal(GetOtherPara(oXMLPara, oRootPara, 1))
        InMainOut = False

        If nID <= 0 Then
            InMainOut = False
            Exit Function
        End If

        ''加载入库主记录
        sSQL = "SELECT * FROM WMSInMain WHERE InMainID=" & nID
        recSel = G_objService.DB_ExecSelectSQL(sSQL, False)
        oOutPreMain = New Fennoza.AWWMSMain.WMSOutPreMain
        oOutPreMain.SetService(G_objService)

        ''加载入库明细


        sSQL1 = "SELECT * FROM WMSInItem WHERE InMainID=" & nID
        recSel1 = G_objService.DB_ExecSelectSQL(sSQL1, False)
        oOutPreItem = New Fennoza.AWWMSMain.WMSOutPreItem
        oOutPreItem.SetService(G_objService)
        ''新建出库计划
        For lID = 0 To recSel1.RecordCount - 1
            oOutPreItem.ClearData(False)
            nItemQty = G_objService.SB_MyVal(recSel1.Fields("InItemQty").Value)
            nRealQty = G_objService.SB_MyVal(recSel1.Fields("InItemOutQty").Value)
            ' A record whose shipped quantity has reached its received quantity, for example
            ' InItemQty 10 and InItemOutQty 10, aborts the conversion before anything is saved.
            If nRealQty >= nItemQty Then
                m_strErrorMsg = "该记录已全部出库！"
                InMainOut = False
                Exit Function

            End If
            recSel1.MoveNext()
        Next
        If recSel1.RecordCount > 0 Then recSel1.MoveFirst()
        ' The flow number, code and contract code are copied from the inbound order. VenderNo
        ' becomes the buyer and InCustomerNo the customer. The warehouse, department and person
        ' numbers come from LG_GetParaStr, not from the inbound record.
        oOutPreMain.OutPreMainFlowNo = G_objService.SB_MyTrim(recSel.Fields("InMainFlowNo").Value)
        oOutPreMain.OutPreMainCode = G_objService.SB_MyTrim(recSel.Fields("InMainCode").Value)
        oOutPreMain.OutPreMainDate = Now
        oOutPreMain.OutPreMainTime = Now
        oOutPreMain.OutPreMainQuantity = G_objService.SB_MyVal(recSel.Fields("InMainQty").Value)
        oOutPreMain.OutPreMainStatus = G_objService.SB_MyVal(recSel.Fields("InMainStatus").Value)
        oOutPreMain.OutPreMainNote = ""
        oOutPreMain.OutPrePersonNo = G_objService.LG_GetParaStr(101)
        oOutPreMain.DepartmentNo = G_objService.LG_GetParaStr(100)
        oOutPreMain.PreBuyerNo = G_objService.SB_MyTrim(recSel.Fields("VenderNo").Value)
        oOutPreMain.PreOutCustomerNo = G_objService.SB_MyTrim(recSel.Fields("InCustomerNo").Value)
        oOutPreMain.WareHouseNo = G_objService.LG_GetParaStr(110)
        oOutPreMain.OutPreMainType = G_objService.SB_MyVal(recSel.Fields("InMainType").Value)
        oOutPreMain.OutPreMainPkgQty = G_objService.SB_MyVal(recSel.Fields("InMainPkgQty").Value)
        oOutPreMain.MakingPersonNo = G_objService.LG_GetParaStr(101)
        oOutPreMain.MakingDate = Now
        oOutPreMain.OutPreContractCode = G_objService.SB_MyTrim(recSel.Fields("InContractCode").Value)
        oOutPreMain.PreSendAddr = ""
        oOutPreMain.OrderOutDate = Now
        oOutPreMain.VenderContactor = G_objService.SB_MyTrim(recSel.Fields("VenderContactor").Value)
        oOutPreMain.VenderTel = G_objService.SB_MyTrim(recSel.Fields("VenderTel").Value)
        oOutPreMain.VenderFax = G_objService.SB_MyTrim(recSel.Fields("VenderFax").Value)
        oOutPreMain.VenderEmail = G_objService.SB_MyTrim(recSel.Fields("VenderEmail").Value)
        oOutPreMain.CustomerContactor = G_objService.SB_MyTrim(recSel.Fields("CustomerContactor").Value)
        oOutPreMain.CustomerTel = G_objService.SB_MyTrim(recSel.Fields("CustomerTel").Value)
        oOutPreMain.CustomerFax = G_objService.SB_MyTrim(recSel.Fields("CustomerFax").Value)
        oOutPreMain.CustomerEmail = G_objService.SB_MyTrim(recSel.Fields("CustomerEmail").Value)
        oOutPreMain.SaveToDB()
        ''保存出库主记录
        If oOutPreMain.SaveToDB() = True Then

            ' The loop makes one plan line per inbound line and advances recSel1 with MoveNext
            ' inside the loop.
            For lID = 0 To recSel1.RecordCount - 1
                oOutPreItem.ClearData(False)
                oOutPreItem.OutPreMainID = oOutPreMain.OutPreMainID
                oOutPreItem.OutPreItemTye = G_objService.SB_MyVal(recSel1.Fields("InItemType").Value)
                oOutPreItem.OutPreItemQty = G_objService.SB_MyVal(recSel1.Fields("InItemQty").Value)
                oOutPreItem.OutPreItemPri = G_objService.SB_MyVal(recSel1.Fields("InItemPri").Value)
                oOutPreItem.OutPreItemAmount = G_objService.SB_MyVal(recSel1.Fields("InItemAmount").Value)
                oOutPreItem.OutPreItemCargoNo = G_objService.SB_MyTrim(recSel1.Fields("InItemCargoNo").Value)
                oOutPreItem.OutPreItemStyleNo = G_objService.SB_MyTrim(recSel1.Fields("InItemStyleNo").Value)
                oOutPreItem.OutPreItemCodeNo = G_objService.SB_MyTrim(recSel1.Fields("InItemCodeNo").Value)
                oOutPreItem.OutPreItemOutQty = G_objService.SB_MyVal(recSel1.Fields("InItemOutQty").Value)
                oOutPreItem.OutPrePackageQty = G_objService.SB_MyVal(recSel1.Fields("InPackageQty").Value)
                ' The remaining package count is received minus shipped, clamped at zero. For
                ' example, 5 received and 2 shipped gives 3, while 5 received and 7 shipped gives
                ' -2 and is stored as 0.
                nPackageQty = G_objService.SB_MyVal(recSel1.Fields("InPackageQty").Value - recSel1.Fields("InItemOutPkgQty").Value)
                If nPackageQty >= 0 Then
                    oOutPreItem.InStockPkgQty = nPackageQty
                Else
                    oOutPreItem.InStockPkgQty = 0
                End If
                ' The same rule applies to item quantity. For example, 100 received and 40 shipped
                ' gives InStockItemQty 60.
                nItemQty = (G_objService.SB_MyVal(recSel1.Fields("InItemQty").Value - recSel1.Fields("InItemOutQty").Value))
                If nItemQty >= 0 Then
                    oOutPreItem.InStockItemQty = nItemQty
                Else
                    oOutPreItem.InStockItemQty = 0
                End If
                ' ReadyPkgQty and ReadyItemQty start equal to OutPrePackageQty and OutPreItemQty,
                ' since both come from InPackageQty and InItemQty. OutPreMainToOutMain later
                ' requires these pairs to match.
                oOutPreItem.ReadyPkgQty = G_objService.SB_MyVal(recSel1.Fields("InPackageQty").Value)
                oOutPreItem.ReadyItemQty = G_objService.SB_MyVal(recSel1.Fields("InItemQty").Value)
                oOutPreItem.OutPreQtyPerPackage = G_objService.SB_MyVal(recSel1.Fields("InQtyPerPackage").Value)
                oOutPreItem.OutPreItemColor = G_objService.SB_MyTrim(recSel1.Fields("InItemColor").Value)
                oOutPreItem.OutPreItemCode = G_objService.SB_MyTrim(recSel1.Fields("InItemCode").Value)
                oOutPreItem.OutPreItemHSCode = G_objService.SB_MyTrim(recSel1.Fields("InItemHSCode").Value)
                oOutPreItem.OutPreItemCargoModel = G_objService.SB_MyTrim(recSel1.Fields("InItemCargoModel").Value)
                oOutPreItem.OutPrePackageID = G_objService.SB_MyVal(recSel1.Fields("InPackageID").Value)
                ' MoveNext comes before SaveToDB, but every field was already copied into
                ' oOutPreItem, so the saved values are unaffected.
                recSel1.MoveNext()
                oOutPreItem.SaveToDB()
            Next
        End If
        ''分配

        If InItemAutoAll(oOutPreMain.OutPreMainID) = False Then
            InMainOut = False
            Exit Function
        End If

        ' These checks run after InItemAutoAll, so they see each plan line as allocation left it.
        If OutPreMainToOutMain(oOutPreMain.OutPreMainID) = False Then
            InMainOut = False
            Exit Function
        End If

        ' MakeToOutMain builds the outbound record from the plan and fills OutMainID, which is
        ' sent back to the caller.
        If oOutPreMain.MakeToOutMain(oOutPreMain.OutPreMainID) = True Then
            GetXmlRetBase(oXMLRet, oRootRet, True, "Successfully!")
            Call AddOneElem(oXMLRet, oRootRet, "MainID", oOutPreMain.OutMainID)
            InMainOut = True
        Else
            m_strErrorMsg = oOutPreMain.ErrorMessage
            InMainOut = False
            Exit Function
        End If

    End Function
    ''' <summary>
    ''' Auto-allocates every line of an outbound plan given directly by ID. It is the internal form
    ''' of InItemAutoAddAll, without CheckTotal or XML output. It returns False when the plan does
    ''' not load, and otherwise the result of the last line processed.
    ''' </summary>
    Private Function InItemAutoAll(lOutPreMainID As Integer)
        Dim recSel As ADODB.Recordset
        Dim oOutPreMain As Fennoza.AWWMSMain.WMSOutPreMain
        Dim sSQL As String
        Dim nID As Integer

        Dim oOutPreItem As Fennoza.AWWMSMain.WMSOutPreItem
        oOutPreMain = New Fennoza.AWWMSMain.WMSOutPreMain
        oOutPreItem = New Fennoza.AWWMSMain.WMSOutPreItem
        oOutPreMain.SetService(G_objService)

        oOutPreItem.SetService(G_objService)

        If oOutPreMain.LoadFromDB(lOutPreMainID) = False Then
            InItemAutoAll = False
            Exit Function
        Else
            sSQL = "SELECT OutPreItemID FROM WMSOutPreItem WHERE OutPreMainID=" & lOutPreMainID
            recSel = G_objService.DB_ExecSelectSQL(sSQL, False)
            While recSel.EOF = False
                ' The ID is read from the current row before allocation, and one object is reused
                ' for every line.
                nID = Val(G_objService.SB_MyVal(recSel.Fields("OutPreItemID").Value))
                If oOutPreItem.MakeItemAllocateAuto(0, nID, "", "") Then
                    InItemAutoAll = True
                Else
                    m_strErrorMsg = oOutPreItem.ErrorMessage
                    InItemAutoAll = False
                End If
                recSel.MoveNext()
            End While
        End If
    End Function
    ''' <summary>
    ''' Checks that an outbound plan can become an outbound record. It returns False with a message
    ''' when the plan has no warehouse number, has no lines, or has any line whose planned and ready
    ''' quantities differ or whose cargo number is empty. The first failing line ends the scan.
    ''' </summary>
    Private Function OutPreMainToOutMain(ByVal lOutPreMainID As Integer)
        Dim oOutPreItem As Fennoza.AWWMSMain.WMSOutPreItem
        Dim oOutPreMain As Fennoza.AWWMSMain.WMSOutPreMain
        Dim recSel As ADODB.Recordset
        Dim sSQL As String
        Dim ReadyPkgQty As Decimal
        Dim ReadyItemQty As Decimal
        Dim OutPreItemQty As Decimal
        Dim OutPrePackageQty As Decimal
        Dim OutPreItemCargoNo As String

        If lOutPreMainID <= 0 Then
            OutPreMainToOutMain = False
            Exit Function
        End If

        oOutPreItem = New Fennoza.AWWMSMain.WMSOutPreItem
        oOutPreMain = New Fennoza.AWWMSMain.WMSOutPreMain
        oOutPreMain.SetService(G_objService)

        oOutPreItem.SetService(G_objService)
        sSQL = "SELECT * FROM WMSOutPreItem WHERE OutPreMainID=" & lOutPreMainID
        recSel = G_objService.DB_ExecSelectSQL(sSQL, False)

        ' The header is loaded only to read WareHouseNo. The line rows were already selected
        ' above.
        oOutPreMain.LoadFromDB(lOutPreMainID)

        ' The warehouse number is checked before any line, so a plan missing it fails even if all
        ' its lines are ready.
        If oOutPreMain.WareHouseNo = "" Then
            m_strErrorMsg = "该订单仓库信息不完整不能出库！"
            OutPreMainToOutMain = False
            Exit Function
        End If
        '无货物不能进行出库
        While recSel.EOF = True
            ' This While acts as an If: it can run at most once, because it always exits.
            m_strErrorMsg = "该订单没有货物不能出库！"
            OutPreMainToOutMain = False
            Exit Function
        End While

        While recSel.EOF = False
            ' The values are read as trimmed text and converted to Decimal on assignment, so
            ' numeric comparisons follow.
            OutPrePackageQty = G_objService.SB_MyTrim(recSel.Fields("OutPrePackageQty").Value)
            OutPreItemQty = G_objService.SB_MyTrim(recSel.Fields("OutPreItemQty").Value)
            ReadyPkgQty = G_objService.SB_MyTrim(recSel.Fields("ReadyPkgQty").Value)
            ReadyItemQty = G_objService.SB_MyTrim(recSel.Fields("ReadyItemQty").Value)
            OutPreItemCargoNo = G_objService.SB_MyTrim(recSel.Fields("OutPreItemCargoNo").Value)
            '不满足出库条件的
            If OutPrePackageQty > ReadyPkgQty Or OutPreItemQty > ReadyItemQty Then
                ' A line is under-allocated when a planned quantity exceeds its ready quantity.
                ' For example, 10 packages planned with 8 ready is reported here.
                m_strErrorMsg = "此订单还没有完全配完货，不能转为出库记录！"
                OutPreMainToOutMain = False
                Exit Function
                '配货数大于计划出库
            ElseIf OutPrePackageQty < ReadyPkgQty Or OutPreItemQty < ReadyItemQty Then
                ' The reverse case is over-allocation. For example, 10 planned with 12 ready fails
                ' with the "allocated more than ordered" message.
                m_strErrorMsg = "配货数大于订单数，请修改后出库！"
                OutPreMainToOutMain = False
                Exit Function
                '没有分配货物的
            ElseIf OutPreItemCargoNo = "" Then
                ' This check is reached only when both quantity pairs match, so a quantity
                ' mismatch is reported before an empty cargo number.
                m_strErrorMsg = "货物名为空不能出库！"
                OutPreMainToOutMain = False
                Exit Function
            End If
            recSel.MoveNext()
        End While
        OutPreMainToOutMain = True
    End Function

End Class
