Imports System.Web.UI
Imports CalvoBex
Imports Fennoza.AWTruckMain
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports Fennoza.SysInterface

''' <summary>
''' Edit page for one truck waybill. Page_Load runs on every request before any button handler. It
''' fills controls only on the first request, from the stored record or from new-bill defaults and
''' selected stock. It recomputes the title, picker filters, locks and tab settings on every
''' request. The button handlers reload the record from the database themselves before acting on
''' it.
''' </summary>
Public Class TMSCarBillRec : Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' Waybill business object. It must be bound to G_objService before any LoadFromDB or SaveToDB.
    ''' A new page instance is created for each request, so on postbacks Page_Load reloads it for an
    ''' existing waybill.
    ''' </summary>
    Public oTrkCarBill As New Fennoza.AWTruckMain.TrkCarBill
    ''' <summary>
    ''' Starts from the "cartype" query value (Val gives 0 when it is missing) and is replaced by
    ''' the stored CarBillType when an existing waybill is loaded. 0 gives the long-haul title; any
    ''' other value gives the short-haul title; 1 also presets the load and destination locations.
    ''' </summary>
    Public Cartype As Integer

    ''' <summary>
    ''' Milestone node record. Existing waybills load only the first SvcOrderNode row whose
    ''' TrkCarBillID matches. After a save, MakeEachSave uses it to create nodes for the waybill or
    ''' for its orders.
    ''' </summary>
    Public oOBLNode As New Fennoza.AWTruckMain.SvcOrderNode
    Public TitleName As String

    Public lFieldType As Integer = -1
    ''' <summary>
    ''' Any positive "Lock" query value locks the whole form after the group and user rules below
    ''' have been applied.
    ''' </summary>
    Public lLock As Integer = -1

    ''' <summary>
    ''' Copied into CarBillOpType only when a new waybill is initialised; existing waybills keep
    ''' their stored value.
    ''' </summary>
    Public lMyCarBillOpType As Integer = -1
    '库存明细传入ID
    Private strStockItemID As String = ""
    '数量
    Private strQty As String = ""
    ''' <summary>
    ''' Comma-separated tab ids passed to CtlTabExt1.TabInvisible. Entries are appended with a comma
    ''' only when the string is not empty, so "" plus 376 gives "376".
    ''' </summary>
    Private strTabInvisible As String = ""

    ''' <summary>
    ''' The query string is re-read on every request, including postbacks. BtnSave depends on this
    ''' to receive strStockItemID and strQty again when it creates stowage items.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Both objects must be bound to the service before the loads below.
        oTrkCarBill.SetService(G_objService)
        oOBLNode.SetService(G_objService)

        Cartype = Val(Request.Item("cartype"))
        lFieldType = Val(Request.Item("FieldType"))

        lMyCarBillOpType = Val(Request.Item("CarBillOpType"))

        lLock = Val(Request.Item("Lock"))
        '仓库出库库存明细传入
        strStockItemID = G_objService.SB_MyTrim(Request.Item("lKeyID"))
        ' Parallel comma-separated lists. Position k of strQty is the quantity for position k of
        ' strStockItemID when BtnSave builds the stowage items.
        strQty = G_objService.SB_MyTrim(Request.Item("dQty"))

        ' Controls are filled only on the first request. On postbacks they keep the posted values,
        ' which SaveToObj later reads.
        If Not IsPostBack Then
            ' A positive key edits an existing waybill; any other value starts a new one.
            If m_lKeyID > 0 Then
                If oTrkCarBill.LoadFromDB(m_lKeyID) Then
                    Dim strx As String
                    Dim Dbt As DataTable
                    ' Only the first matching node row is used. When there is none, oOBLNode stays
                    ' unloaded and ShowFrObj shows its initial values.
                    strx = "select OrderNodeID from SvcOrderNode where TrkCarBillID=" & m_lKeyID
                    Dbt = G_objService.DB_ExecSelectSQLTable(strx, False)
                    If Dbt.Rows.Count > 0 Then
                        oOBLNode.LoadFromDB(Dbt.Rows(0).Item("OrderNodeID"))
                    End If
                    ' The stored type wins over the query string, so the title follows the record.
                    Cartype = oTrkCarBill.CarBillType
                    ShowFrObj()
                    txtDriverNo.AttSQL = "And MTEmployee.MTCustomerNo ='" & SqlText(mtTruckCarrierNo.Value) & "'"
                Else
                    ' On a failed load the message is stored for the page and also written raw
                    ' into the response. The controls stay unfilled.
                    m_strErrorMsg = "Load Data Error!" & oTrkCarBill.ErrorMessage
                    Response.Write(oTrkCarBill.ErrorMessage)
                End If

            Else                                                    '新建 -1时，不添加
                ' Defaults are set on the object before ShowFrObj copies them to the controls.
                ' CarTypeNo takes the same value as CarBillType.
                oTrkCarBill.MakingDate = Now
                oTrkCarBill.MakingPersonNo = G_objService.LG_GetParaStr(101)
                oTrkCarBill.CarBillType = Cartype
                oTrkCarBill.ReceiptType = 0
                oTrkCarBill.CarTypeNo = Cartype
                oTrkCarBill.CarBillOpType = lMyCarBillOpType
                oTrkCarBill.DepartmentNo = G_objService.LG_GetParaStr(100)

                ' For short-haul bills the load and destination locations both default to the same
                ' parameter 112 value.
                If Cartype = 1 Then
                    oTrkCarBill.LocLoadNo = G_objService.LG_GetParaStr(112)
                    oTrkCarBill.LocDestNo = G_objService.LG_GetParaStr(112)
                End If

                ' ShowFrObj runs before the stock prefill, so the prefill below overwrites these
                ' defaults on the controls but not on the object.
                ShowFrObj()

                '仓库出库库存选择推送，新建运单并填充数据
                '仓库主单界面：TMSCarBillRec.aspx?cartype=0&FieldType=105005&CarBillOpType=82001
                '仓库分单界面：TMSCarBillRec.aspx?cartype=0&FieldType=105005&CarBillOpType=82003
                If strStockItemID.Length > 0 Then
                    Dim strSQL As String = ""
                    Dim objTbl As DataTable = Nothing

                    '取承运商的时间，主单界面需要 运单建立界面需要
                    strSQL = ""
                    ' Groups the selected stock items by the carrier fixed on their order
                    ' customers. The 1900-01-01 placeholder becomes NULL, so MIN and MAX ignore
                    ' it; placeholder and day 5 shipping dates give day 5. If the items span
                    ' several carriers, several rows come back and only the first is used, with no
                    ' ORDER BY to fix which one.
                    strSQL = strSQL + vbCrLf + "Select distinct "
                    strSQL = strSQL + vbCrLf + "	SvcOrderCustomer.FixCarrierNo,"
                    strSQL = strSQL + vbCrLf + "	min(case when SvcOrderCustomer.FixShippingDate='1900-01-01 00:00:00.000' then null else SvcOrderCustomer.FixShippingDate end) as 'FixShippingDate',"
                    strSQL = strSQL + vbCrLf + "	max(case when SvcOrderCustomer.FixArriveDate='1900-01-01 00:00:00.000' then null else SvcOrderCustomer.FixArriveDate end) as 'FixArriveDate'"
                    strSQL = strSQL + vbCrLf + "From "
                    strSQL = strSQL + vbCrLf + "	TrkStockItem Inner join TrkCargoItem on TrkStockItem.TrkCargoItemID = TrkCargoItem.TrkCargoItemID"
                    strSQL = strSQL + vbCrLf + "	Inner Join SvcOrderBill On TrkCargoItem.OrderBillID = SvcOrderBill.OrderBillID"
                    strSQL = strSQL + vbCrLf + "	inner join SvcOrderCustomer On SvcOrderBill.OrderCustomerID = SvcOrderCustomer.OrderCustomerID"
                    strSQL = strSQL + vbCrLf + "Where "
                    ' SqlIDList keeps only numeric entries, so "12, 15,x" becomes IN (12,15). A
                    ' list with no valid number becomes IN (NULL), which matches no row.
                    strSQL = strSQL + vbCrLf + "	TrkStockItem.TrkStockItemID in (" & SqlIDList(strStockItemID) & ")"
                    strSQL = strSQL + vbCrLf + "Group by SvcOrderCustomer.FixCarrierNo "

                    objTbl = G_objService.DB_ExecSelectSQLTable(strSQL, False)
                    If objTbl.Rows.Count > 0 Then
                        mtTruckCarrierNo.Value = G_objService.SB_MyTrim(objTbl.Rows(0).Item("FixCarrierNo"))

                        ' A date is copied only when its trimmed value is non-empty; otherwise the
                        ' control keeps the default from ShowFrObj.
                        If Not G_objService.SB_MyTrim(objTbl.Rows(0).Item("FixShippingDate")) = "" Then
                            dtCarPreDepartDate.Value = G_objService.DB_MyDate(objTbl.Rows(0).Item("FixShippingDate"))
                        End If

                        If Not G_objService.SB_MyTrim(objTbl.Rows(0).Item("FixArriveDate")) = "" Then
                            dtCarPreArrDate.Value = G_objService.DB_MyDate(objTbl.Rows(0).Item("FixArriveDate"))
                        End If

                    End If

                    '取库存明细中的第一票订单
                    strSQL = "select Notifier2,LinerNameC,ActConsigneeNo,svcordershipper.ConsigneeTel,ConsigneeFax from TrkStockItem Inner join TrkCargoItem on TrkStockItem.TrkCargoItemID = TrkCargoItem.TrkCargoItemID"
                    strSQL = strSQL + vbCrLf + "	Inner Join SvcOrderBill On TrkCargoItem.OrderBillID = SvcOrderBill.OrderBillID"
                    strSQL = strSQL + vbCrLf + " inner join svcordershipper on svcorderbill.ordershipperID=svcordershipper.ordershipperID"
                    strSQL = strSQL + vbCrLf + " inner join  svcorderport on svcorderbill.orderportID=svcorderport.orderportID"
                    strSQL = strSQL + vbCrLf + " left join  MTLiner on svcordershipper.Notifier2=MTLiner.LinerNo"
                    strSQL = strSQL + vbCrLf + "Where "
                    ' Only one stock item is read here: item 0 of the list, passed through Val. A
                    ' non-numeric entry becomes 0 and finds no row.
                    strSQL = strSQL & vbCrLf & "	TrkStockItem.TrkStockItemID = (" & Val(G_objService.SB_SeperateGetItem(strStockItemID, 0, ",")) & ")"

                    objTbl = G_objService.DB_ExecSelectSQLTable(strSQL, False)
                    If objTbl.Rows.Count > 0 Then
                        ' LinerNameC is split on "-". The part before the first dash goes through
                        ' GetLiner for the load site and the part after it for the destination;
                        ' "A-B" looks up "A" and "B", and "A" alone sets only the load site. The
                        ' contact fields are filled only when LinerNameC is non-empty.
                        If objTbl.Rows(0).Item("LinerNameC").ToString.Length > 0 Then
                            mtLocLoadNo.Value = GetLiner(objTbl.Rows(0).Item("LinerNameC").ToString.Split("-")(0)) '装货地 
                            If objTbl.Rows(0).Item("LinerNameC").ToString.Split("-").Length > 1 Then
                                mtLocDestNo.Value = GetLiner(objTbl.Rows(0).Item("LinerNameC").ToString.Split("-")(1))  '目的地
                            End If

                            mtCarBillLinerNo.Value = Trim(objTbl.Rows(0).Item("Notifier2").ToString)                               '目的配送商
                            txtTruckContact.Value = Trim(objTbl.Rows(0).Item("ActConsigneeNo").ToString)                           '运营主管
                            txtTruckTel.Value = Trim(objTbl.Rows(0).Item("ConsigneeTel").ToString)                                '预计运营主管联系电话
                            txtTruckEmail.Value = Trim(objTbl.Rows(0).Item("ConsigneeFax").ToString)                              '预计运营主管邮箱
                        End If

                    End If

                End If

            End If
        Else
            If m_lKeyID > 0 Then oTrkCarBill.LoadFromDB(m_lKeyID)
        End If

        If Cartype = 0 Then
            TitleName = "长途运单"
        Else
            TitleName = "短驳运单"
        End If

        mtCostFeeGrpNo.AttSQL = "And Innertype=2 "
        ' Op-code choices are limited to type 3 fee groups of the chosen carrier, and only when a
        ' carrier is set. On the first request for an existing bill, ShowFrObj has already filled
        ' the carrier.
        If mtTruckCarrierNo.Value.Length > 0 Then
            mtOPNote.AttSQL = " And MTFeeGroup.FeeGroupType=3 " & " And MTFeeGroup.CustomerNo ='" & SqlText(mtTruckCarrierNo.Value) & "'"
        End If

        Dim strSQL2 As String = ""
        Dim objTbl2 As DataTable = Nothing
        ' Looks up the group of the current login parameter 101, the same value stored as
        ' MakingPersonNo on new bills. Only the first group row is checked.
        strSQL2 = " select UserGroupNo from SysSetUserGroup where " & " EmployeeNo ='" & G_objService.LG_GetParaStr(101) & "'"
        objTbl2 = G_objService.DB_ExecSelectSQLTable(strSQL2, False)
        If objTbl2 IsNot Nothing Then
            If objTbl2.Rows.Count > 0 Then
                ' Group 94 or 100 always hides tab 376. It also locks the form when the status is
                ' 200 or above.
                If Val(objTbl2.Rows(0).Item("UserGroupNo").ToString) = 94 Or Val(objTbl2.Rows(0).Item("UserGroupNo").ToString) = 100 Then

                    ' On the first request the status comes from the record; on postbacks it is
                    ' the posted control value.
                    If Val(ctCarBillStatus.Value) >= 200 Then
                        PageLockForm()
                    End If
                    strTabInvisible = strTabInvisible & IIf(strTabInvisible = "", "376", ",376")
                End If
            End If
        End If

        ' These two login values get the status control unlocked, even when the group rule above
        ' locked the form.
        If G_objService.LG_GetParaStr(101) = "XX" Or G_objService.LG_GetParaStr(101) = "GQ-ZT" Then
            PageUnLockCtrl(ctCarBillStatus)
        End If

        If (lLock > 0) Then
            PageLockForm()
        End If

        ' 1 is the value BtnGetCBL rejects as already pushed. oTrkCarBill is loaded in Page_Load
        ' on every request for an existing waybill, so this reads the stored value.
        ' After locking, the withdraw button and the tab control are reopened.
        If oTrkCarBill.CarAirSeaType = 1 Then
            PageLockForm()
            PageUnLockCtrl(BtnDtlCBL)
            PageUnLockCtrl(CtlTabExt1)
        End If

        mtTruckCarrierNo.SelPara = "CustomerNo"
        mtLocLoadNo.SelPara = "LocLoadNo"
        mtLocDestNo.SelPara = "LocDestNo"
        txtCarCode.SelPara = "CarCode"
        txtDriverNo.SelPara = "DriverNo"

        m_lInputChkIdx = 40005 'Tms 审核用
        CtlTabExt1.FormPageIndex = 30010
        ' Tab parameters are the waybill key, its status and a fixed 1. The status is the stored
        ' one for an existing waybill.
        CtlTabExt1.TabPara(0) = m_lKeyID
        CtlTabExt1.TabInvisible = strTabInvisible
        CtlTabExt1.TabPara(1) = oTrkCarBill.CarBillStatus
        CtlTabExt1.TabPara(2) = 1

        ' Caption and tooltip are fetched by fixed caption ids on every request.
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)

        ' Runs after all lock and unlock decisions, against oTrkCarBill in its current state.
        PrvCheck()
    End Sub

    ''' <summary>
    ''' Save handler. For an existing bill it reloads the record and overwrites it from the
    ''' controls, so stored fields that SaveToObj does not touch survive. A new bill is saved first;
    ''' then, when stock ids and quantities were passed, it gets stowage items, a stowage status,
    ''' nodes, order date sync and a notification. Without them it gets only node 1.
    ''' </summary>
    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        If m_lKeyID > 0 Then
            If oTrkCarBill.LoadFromDB(m_lKeyID) Then   '已有装入，直接保存 
                SaveToObj()
                If oTrkCarBill.SaveToDB() Then
                    ' Marks the page object as loaded and edited after a successful update.
                    Me.ViewState("VS_ObjStatus") = SysConst.SysObjStatusConstants.LoadedFrDB_Edited
                Else
                    ' The message includes the numeric ObjStatus to help trace a failed save.
                    m_strErrorMsg = "objStatus=" & Convert.ToString(CInt(oTrkCarBill.ObjStatus)) & "Save Data Error!" & oTrkCarBill.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oTrkCarBill.ErrorMessage & "Key=" & m_lKeyID
            End If
        Else
            ' Only the new-bill path is inside Try. Exceptions in the edit path are not caught
            ' here.
            Try
                SaveToObj()
                If oTrkCarBill.SaveToDB() Then
                    '库存明细数据传入，生成装载货物明细
                    If strStockItemID.Length > 0 And strQty.Length > 0 Then
                        Dim max, k As Integer
                        ' Counts the ids and reads position k of both lists for k = 1 to max. A
                        ' missing or non-numeric entry makes CInt or CDbl throw into the Catch.
                        ' The waybill is already saved at that point, so the remaining stowage
                        ' items, nodes and date sync are not made.
                        max = G_objService.SB_SeperateGetCount(strStockItemID, ",")
                        For k = 1 To max Step 1
                            Dim myStock As Integer = CInt(G_objService.SB_SeperateGetItem(strStockItemID, k, ","))
                            Dim dblQty As Double = CDbl(G_objService.SB_SeperateGetItem(strQty, k, ","))
                            ' A failed item only appends its error message; the loop goes on and
                            ' later steps still run.
                            If Not oTrkCarBill.MakeStowageStockItem(oTrkCarBill.TrkCarBillID, myStock, "", -1, dblQty, -1) Then
                                m_strErrorMsg = m_strErrorMsg & oTrkCarBill.ErrorMessage
                            End If
                        Next

                        '生成装载状态
                        oTrkCarBill.MakeStatusStowage(oTrkCarBill.TrkCarBillID)
                        '生成发船节点 start
                        oOBLNode.MakeEachSave(-1, oTrkCarBill.TrkCarBillID, 1, Now, "")

                        ' Nodes 1 and 2 are created for the waybill at the current time, with -1
                        ' in the order argument.
                        oOBLNode.MakeEachSave(-1, oTrkCarBill.TrkCarBillID, 2, Now, "")

                        'start 同步订单发货时间 SvcOrderCustomer
                        Dim strSQL As String = ""
                        Dim objTbl As DataTable = Nothing
                        Dim strUpdateSQL As String = ""

                        '取每票订单客户当前的时间-发船时间，抵达时间
                        strSQL = ""
                        ' Runs after the stowage loop and reads the orders linked to this waybill
                        ' through TrkTransBill, together with their customers' current dates.
                        strSQL = strSQL & vbCrLf & "Select "
                        strSQL = strSQL & vbCrLf & "	TrkTransBill.OrderBillID"
                        strSQL = strSQL & vbCrLf & "	,SvcOrderCustomer.OrderCustomerID"
                        strSQL = strSQL & vbCrLf + "	,SvcOrderCustomer.FixShippingDate"
                        strSQL = strSQL & vbCrLf + "	,SvcOrderCustomer.FixArriveDate"
                        strSQL = strSQL & vbCrLf & "From"
                        strSQL = strSQL & vbCrLf & "	TrkTransBill Inner Join SvcOrderBill On TrkTransBill.OrderBillID = SvcOrderBill.OrderBillID"
                        strSQL = strSQL & vbCrLf & "	Inner Join SvcOrderCustomer On SvcOrderBill.OrderCustomerID = SvcOrderCustomer.OrderCustomerID"
                        strSQL = strSQL & vbCrLf & "Where"
                        strSQL = strSQL & vbCrLf & "	TrkTransBill.TrkCarBillID=" & oTrkCarBill.TrkCarBillID
                        objTbl = G_objService.DB_ExecSelectSQLTable(strSQL, False)

                        If objTbl.Rows.Count > 0 Then
                            ' For each order, node 3 is created against the order (waybill
                            ' argument -1). Its customer dates are then rewritten: a stored date
                            ' is kept unless it equals the placeholder, in which case the
                            ' waybill's planned departure or arrival replaces it.
                            For l As Integer = 0 To objTbl.Rows.Count - 1

                                '生成 中转-发船|抵达时间
                                oOBLNode.MakeEachSave(CInt(G_objService.SB_MyVal(objTbl.Rows(l).Item("OrderBillID"))), -1, 3, Now, "")

                                strUpdateSQL = "Update SvcOrderCustomer Set "

                                If objTbl.Rows(l).Item("FixShippingDate") = "1900-01-01" Then
                                    strUpdateSQL = strUpdateSQL + " FixShippingDate='" & oTrkCarBill.CarPreDepartDate & "'"
                                Else
                                    strUpdateSQL = strUpdateSQL + " FixShippingDate='" & objTbl.Rows(l).Item("FixShippingDate") & "'"
                                End If

                                If objTbl.Rows(l).Item("FixArriveDate") = "1900-01-01" Then
                                    strUpdateSQL = strUpdateSQL + " ,FixArriveDate='" & oTrkCarBill.CarPreArrDate & "'"
                                Else
                                    strUpdateSQL = strUpdateSQL + ",FixArriveDate='" & objTbl.Rows(l).Item("FixArriveDate") & "'"
                                End If

                                ' Keyed by OrderCustomerID. Two orders sharing a customer update
                                ' the same row twice with the same values.
                                strUpdateSQL = strUpdateSQL + " Where OrderCustomerID=" & objTbl.Rows(l).Item("OrderCustomerID")
                                G_objService.DB_ExecUpdateSQL(strUpdateSQL, False)

                            Next
                        End If
                        'end

                        '推送消息
                        Dim objStatus As New Fennoza.AWTruckMain.TrkCarBill_Status
                        ' The notification is sent after the date sync, with kind 0 and the
                        ' current time formatted as text.
                        objStatus.SetService(G_objService)
                        objStatus.PushCarBillnotification(oTrkCarBill.TrkCarBillID, 0, Now.ToString("yyyy-MM-dd HH:mm:ss"))

                        ' Must come last, because it switches the page to the newly created id.
                        PageAfterSaveInit(oTrkCarBill.TrkCarBillID, "", 0)
                    Else
                        '生成发船节点 start
                        oOBLNode.MakeEachSave(-1, oTrkCarBill.TrkCarBillID, 1, Now, "")
                        PageAfterSaveInit(oTrkCarBill.TrkCarBillID, "", 0)
                    End If

                Else
                    m_strErrorMsg = "Save Data Error!" & oTrkCarBill.ErrorMessage
                End If
            Catch ex As Exception
                ' Any exception in the new-bill path is reported as the message text; steps
                ' completed before it are not undone.
                m_strErrorMsg = "运单保存异常!" & ex.Message
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Copies the object and the node record into the controls, converting numeric fields to
    ''' Decimal with CDec. CarAirSeaType and all node fields are shown here but not written back by
    ''' SaveToObj, so this form never changes them.
    ''' </summary>
    Private Sub ShowFrObj()
        mtCarBillSiteNo.Value = oTrkCarBill.CarBillSiteNo
        ctCarBillType.Value = oTrkCarBill.CarBillType
        ctCarBillStatus.Value = oTrkCarBill.CarBillStatus
        ctCarBillInnerType.Value = oTrkCarBill.CarBillInnerType
        ctCarAirSeaType.Value = oTrkCarBill.CarAirSeaType

        ctCarBillOpType.Value = oTrkCarBill.CarBillOpType
        txtCarBillNote.Value = oTrkCarBill.CarBillNote
        ctCarOverFlag.Value = oTrkCarBill.CarOverFlag
        dtCarOverDate.Value = oTrkCarBill.CarOverDate
        mtCarOverPersonNo.Value = oTrkCarBill.CarOverPersonNo
        txtCarBillFlowNo.Value = oTrkCarBill.CarBillFlowNo
        txtCarBillCode.Value = oTrkCarBill.CarBillCode
        txtCarBillBarCode.Value = oTrkCarBill.CarBillBarCode

        mtCarBillLinerNo.Value = oTrkCarBill.CarBillLinerNo
        ctCarBillLinerType.Value = oTrkCarBill.CarBillLinerType
        mtDepartmentNo.Value = oTrkCarBill.DepartmentNo
        mtOpNo.Value = oTrkCarBill.OpNo

        mtTruckCarrierNo.Value = oTrkCarBill.TruckCarrierNo
        txtTruckContact.Value = oTrkCarBill.TruckContact
        txtTruckTel.Value = oTrkCarBill.TruckTel
        txtTruckEmail.Value = oTrkCarBill.TruckEmail

        ctCarTypeNo.Value = oTrkCarBill.CarTypeNo
        txtCarBodyCode.Value = oTrkCarBill.CarBodyCode
        txtCarSealCode.Value = oTrkCarBill.CarSealCode
        mtLocLoadNo.Value = oTrkCarBill.LocLoadNo
        mtLocDestNo.Value = oTrkCarBill.LocDestNo
        txtDriverNo.Value = oTrkCarBill.DriverNo
        txtDriverMobile.Value = oTrkCarBill.DriverMobile
        txtSubDriverNo.Value = oTrkCarBill.SubDriverNo
        txtEscortNo.Value = oTrkCarBill.EscortNo
        dtCarPreOutStkDate.Value = oTrkCarBill.CarPreOutStkDate
        txtGPSLocation.Value = oTrkCarBill.GPSLocation                                  '当前位置

        dtCarPreDepartDate.Value = oTrkCarBill.CarPreDepartDate
        dtCarActDepartDate.Value = oTrkCarBill.CarActDepartDate
        dtCarPreArrDate.Value = oTrkCarBill.CarPreArrDate
        dtCarActArrDate.Value = oTrkCarBill.CarActArrDate

        nmTimeLimitCount.Value = CDec(oTrkCarBill.TimeLimitCount)
        nmDistanceStd.Value = oTrkCarBill.DistanceStd
        nmDistanceReal.Value = oTrkCarBill.DistanceReal
        nmMeterStart.Value = CDec(oTrkCarBill.MeterStart)
        nmMeterEnd.Value = CDec(oTrkCarBill.MeterEnd)
        nmOilStd.Value = CDec(oTrkCarBill.OilStd)
        nmOilReal.Value = CDec(oTrkCarBill.OilReal)
        nmCarTotalQty.Value = CDec(oTrkCarBill.CarTotalQty)
        nmCarTotalWT.Value = CDec(oTrkCarBill.CarTotalWT)
        nmCarTotalVol.Value = CDec(oTrkCarBill.CarTotalVol)
        nmCarTotalPkg.Value = CDec(oTrkCarBill.CarTotalPkg)

        mtMakingPersonNo.Value = oTrkCarBill.MakingPersonNo
        dtMakingDate.Value = oTrkCarBill.MakingDate
        ctStowageFlag.Value = oTrkCarBill.StowageFlag
        mtStowagePersonNo.Value = oTrkCarBill.StowagePersonNo
        dtStowageDate.Value = oTrkCarBill.StowageDate

        nmUseHourCount.Value = oTrkCarBill.UseHourCount

        mtCostFeeGrpNo.Value = oTrkCarBill.CostFeeGrpNo '运力属性
        txtCarCode.Value = oTrkCarBill.CarCode          '车牌号码
        mtOPNote.Value = oTrkCarBill.OPNote             '作业代码

        ctOrderNode1Flag.Value = oOBLNode.OrderNode1Flag
        mtOrderNode1PersonNo.Value = oOBLNode.OrderNode1PersonNo
        dtOrderNode1Date.Value = oOBLNode.OrderNode1Date
        dtOrderNodeActualDate.Value = oOBLNode.OrderNodeActualDate
        ctOrderNode2Flag.Value = oOBLNode.OrderNode2Flag
        mtOrderNode2PersonNo.Value = oOBLNode.OrderNode2PersonNo
        dtOrderNode2Date.Value = oOBLNode.OrderNode2Date
        dtOrderNode2ActualDate.Value = oOBLNode.OrderNode2ActualDate
        ctOrderNode3Flag.Value = oOBLNode.OrderNode3Flag
        mtOrderNode3PersonNo.Value = oOBLNode.OrderNode3PersonNo
        dtOrderNode3Date.Value = oOBLNode.OrderNode3Date
        dtOrderNode3ActualDate.Value = oOBLNode.OrderNode3ActualDate
        ctOrderNode4Flag.Value = oOBLNode.OrderNode4Flag
        mtOrderNode4PersonNo.Value = oOBLNode.OrderNode4PersonNo
        dtOrderNode4Date.Value = oOBLNode.OrderNode4Date
        dtOrderNode4ActualDate.Value = oOBLNode.OrderNode4ActualDate
        ctOrderNode5Flag.Value = oOBLNode.OrderNode5Flag
        mtOrderNode5PersonNo.Value = oOBLNode.OrderNode5PersonNo
        dtOrderNode5Date.Value = oOBLNode.OrderNode5Date
        dtOrderNode5ActualDate.Value = oOBLNode.OrderNode5ActualDate
        ctOrderNode6Flag.Value = oOBLNode.OrderNode6Flag
        mtOrderNode6PersonNo.Value = oOBLNode.OrderNode6PersonNo
        dtOrderNode6Date.Value = oOBLNode.OrderNode6Date
        dtOrderNode6ActualDate.Value = oOBLNode.OrderNode6ActualDate
        ctOrderNode7Flag.Value = oOBLNode.OrderNode7Flag
        mtOrderNode7PersonNo.Value = oOBLNode.OrderNode7PersonNo
        dtOrderNode7Date.Value = oOBLNode.OrderNode7Date
        dtOrderNode7ActualDate.Value = oOBLNode.OrderNode7ActualDate
        ctOrderNode8Flag.Value = oOBLNode.OrderNode8Flag
        mtOrderNode8PersonNo.Value = oOBLNode.OrderNode8PersonNo
        dtOrderNode8Date.Value = oOBLNode.OrderNode8Date
        dtOrderNode8ActualDate.Value = oOBLNode.OrderNode8ActualDate
        ctOrderNode9Flag.Value = oOBLNode.OrderNode9Flag
        mtOrderNode9PersonNo.Value = oOBLNode.OrderNode9PersonNo
        dtOrderNode9Date.Value = oOBLNode.OrderNode9Date
        dtOrderNode9ActualDate.Value = oOBLNode.OrderNode9ActualDate
        ctOrderNode10Flag.Value = oOBLNode.OrderNode10Flag
        mtOrderNode10PersonNo.Value = oOBLNode.OrderNode10PersonNo
        dtOrderNode10Date.Value = oOBLNode.OrderNode10Date
        dtOrderNode10ActualDate.Value = oOBLNode.OrderNode10ActualDate
        ctReceiptType.Value = oTrkCarBill.ReceiptType
        clCarRoadType.Value = oTrkCarBill.CarRoadType
        txtReceiptCode.Value = oTrkCarBill.ReceiptCode
    End Sub

    ''' <summary>
    ''' Reverse of ShowFrObj for the waybill fields only. On edit it must follow LoadFromDB so the
    ''' fields not listed here keep their stored values. It ends by resolving the op code.
    ''' </summary>
    Private Sub SaveToObj()
        oTrkCarBill.CarBillSiteNo = mtCarBillSiteNo.Value
        oTrkCarBill.CarBillType = ctCarBillType.Value
        oTrkCarBill.CarBillStatus = ctCarBillStatus.Value
        oTrkCarBill.CarBillInnerType = ctCarBillInnerType.Value

        oTrkCarBill.CarBillOpType = ctCarBillOpType.Value
        oTrkCarBill.CarBillNote = txtCarBillNote.Value
        oTrkCarBill.CarOverFlag = ctCarOverFlag.Value
        oTrkCarBill.CarOverDate = dtCarOverDate.Value
        oTrkCarBill.CarOverPersonNo = mtCarOverPersonNo.Value
        oTrkCarBill.CarBillFlowNo = txtCarBillFlowNo.Value
        oTrkCarBill.CarBillCode = txtCarBillCode.Value
        oTrkCarBill.CarBillBarCode = txtCarBillBarCode.Value

        oTrkCarBill.CarBillLinerNo = mtCarBillLinerNo.Value
        oTrkCarBill.CarBillLinerType = ctCarBillLinerType.Value
        oTrkCarBill.DepartmentNo = mtDepartmentNo.Value
        oTrkCarBill.OpNo = mtOpNo.Value

        oTrkCarBill.TruckCarrierNo = mtTruckCarrierNo.Value
        oTrkCarBill.TruckContact = txtTruckContact.Value
        oTrkCarBill.TruckTel = txtTruckTel.Value
        oTrkCarBill.TruckEmail = txtTruckEmail.Value

        oTrkCarBill.CarTypeNo = ctCarTypeNo.Value
        oTrkCarBill.CarBodyCode = txtCarBodyCode.Value
        oTrkCarBill.CarSealCode = txtCarSealCode.Value
        oTrkCarBill.LocLoadNo = mtLocLoadNo.Value
        oTrkCarBill.LocDestNo = mtLocDestNo.Value
        oTrkCarBill.DriverNo = txtDriverNo.Value
        oTrkCarBill.DriverMobile = txtDriverMobile.Value
        oTrkCarBill.SubDriverNo = txtSubDriverNo.Value
        oTrkCarBill.EscortNo = txtEscortNo.Value
        oTrkCarBill.CarPreOutStkDate = dtCarPreOutStkDate.Value
        oTrkCarBill.GPSLocation = txtGPSLocation.Value

        oTrkCarBill.CarPreDepartDate = dtCarPreDepartDate.Value
        oTrkCarBill.CarActDepartDate = dtCarActDepartDate.Value
        oTrkCarBill.CarPreArrDate = dtCarPreArrDate.Value
        oTrkCarBill.CarActArrDate = dtCarActArrDate.Value

        oTrkCarBill.TimeLimitCount = nmTimeLimitCount.Value
        oTrkCarBill.DistanceStd = nmDistanceStd.Value
        oTrkCarBill.DistanceReal = nmDistanceReal.Value
        oTrkCarBill.MeterStart = nmMeterStart.Value
        oTrkCarBill.MeterEnd = nmMeterEnd.Value
        oTrkCarBill.OilStd = nmOilStd.Value
        oTrkCarBill.OilReal = nmOilReal.Value
        oTrkCarBill.CarTotalQty = nmCarTotalQty.Value
        oTrkCarBill.CarTotalWT = nmCarTotalWT.Value
        oTrkCarBill.CarTotalVol = nmCarTotalVol.Value
        oTrkCarBill.CarTotalPkg = nmCarTotalPkg.Value

        oTrkCarBill.MakingPersonNo = mtMakingPersonNo.Value
        oTrkCarBill.MakingDate = dtMakingDate.Value
        oTrkCarBill.StowageFlag = ctStowageFlag.Value
        oTrkCarBill.StowagePersonNo = mtStowagePersonNo.Value
        oTrkCarBill.StowageDate = dtStowageDate.Value
        oTrkCarBill.UseHourCount = nmUseHourCount.Value

        oTrkCarBill.CostFeeGrpNo = mtCostFeeGrpNo.Value              '运力属性
        oTrkCarBill.CarCode = txtCarCode.Value                       '车牌号码
        oTrkCarBill.ReceiptType = ctReceiptType.Value                '收据类型 
        oTrkCarBill.CarRoadType = clCarRoadType.Value
        oTrkCarBill.ReceiptCode = txtReceiptCode.Value               '收据编号

        getmtCusAgentNo()
    End Sub

    '取作业代码
    Private Sub getmtCusAgentNo()
        ' A typed op code is kept. An empty one is looked up as the first type 3, CreditDebitType
        ' 0 fee group for the current carrier and liner; TOP 1 has no ORDER BY. When nothing
        ' matches it stays empty. The result is written to both the control and the object.
        Dim strmtCusAgentNo As String = mtOPNote.Value
        If strmtCusAgentNo.Length <= 0 Then
            Dim strSQL As String = ""
            Dim objTbl As DataTable = Nothing
            strSQL = ""
            strSQL = strSQL & vbCrLf & "Select"
            strSQL = strSQL & vbCrLf & "    Top 1 FeeGroupNo "
            strSQL = strSQL & vbCrLf & "From "
            strSQL = strSQL & vbCrLf & "	MTFeeGroup "
            strSQL = strSQL & vbCrLf & "where "
            strSQL = strSQL & vbCrLf & "    CreditDebitType=0 and FeeGroupType=3 And "
            strSQL = strSQL & vbCrLf & "	CustomerNo='" & SqlText(mtTruckCarrierNo.Value) & "'"
            strSQL = strSQL & vbCrLf & "	And LinerNo='" & SqlText(mtCarBillLinerNo.Value) & "'"
            objTbl = G_objService.DB_ExecSelectSQLTable(strSQL, False)
            If objTbl.Rows.Count > 0 Then
                strmtCusAgentNo = G_objService.SB_MyTrim(objTbl.Rows(0).Item("FeeGroupNo"))
            End If

        End If
        mtOPNote.Value = strmtCusAgentNo
        oTrkCarBill.OPNote = strmtCusAgentNo

    End Sub

    ''' <summary>
    ''' Push handler. It reloads the record, refuses a bill already marked 1, calls the
    ''' "TMS.SetDeliverybill" interface method with the key, and on success refreshes the node
    ''' record and the form.
    ''' </summary>
    Private Sub BtnGetCBL_ServerClick(sender As Object, e As EventArgs) Handles BtnGetCBL.ServerClick
        Dim EDIIf As New EDIInterface
        EDIIf.SetService(G_objService)
        Dim EDIReceiveMsg As New EDIReceive
        Dim EDIResultMsg As New EDIResult

        If oTrkCarBill.LoadFromDB(m_lKeyID) Then
            If oTrkCarBill.CarAirSeaType = 1 Then
                m_strErrorMsg = "送货单已推送，请勿重复推送"
                Return
            End If
        Else
            m_strErrorMsg = "Load Data Error!" & oTrkCarBill.ErrorMessage
            Return
        End If

        EDIReceiveMsg.Method = "TMS.SetDeliverybill"
        EDIReceiveMsg.KeyID = m_lKeyID
        If EDIIf.EDIExecMethod(EDIReceiveMsg, EDIResultMsg) Then
            Dim Dbt As DataTable
            Dim strx As String
            strx = "select OrderNodeID from SvcOrderNode where TrkCarBillID=" & m_lKeyID
            Dbt = G_objService.DB_ExecSelectSQLTable(strx, False)
            If Dbt.Rows.Count > 0 Then
                oOBLNode.LoadFromDB(Dbt.Rows(0).Item("OrderNodeID"))
            End If

            txtDriverNo.AttSQL = "And MTEmployee.MTCustomerNo ='" & SqlText(mtTruckCarrierNo.Value) & "'"
            Cartype = oTrkCarBill.CarBillType
            ' The record is reloaded again after the interface call, so the form shows any changes
            ' the call made to the record.
            oTrkCarBill.LoadFromDB(m_lKeyID)
            ShowFrObj()
            m_strErrorMsg = "推送成功！"
        Else
            m_strErrorMsg = "推送失败，" & EDIResultMsg.ErrorMessage
        End If

    End Sub

    ''' <summary>
    ''' Withdraw handler. It refuses bills whose CarAirSeaType is 2 and calls "TMS.DleDeliverybill".
    ''' On success it clears CarBillCode, saves, refreshes and locks the form.
    ''' </summary>
    Private Sub BtnDtlCBL_ServerClick(sender As Object, e As EventArgs) Handles BtnDtlCBL.ServerClick
        Dim EDIIf As New EDIInterface
        EDIIf.SetService(G_objService)
        Dim EDIReceiveMsg As New EDIReceive
        Dim EDIResultMsg As New EDIResult
        If oTrkCarBill.LoadFromDB(m_lKeyID) Then
            If oTrkCarBill.CarAirSeaType = 2 Then
                m_strErrorMsg = "送货单已弃审，请勿重复推送"
                Return
            End If
        Else
            m_strErrorMsg = "Load Data Error!" & oTrkCarBill.ErrorMessage
            Response.Write(oTrkCarBill.ErrorMessage)
            Return
        End If
        EDIReceiveMsg.Method = "TMS.DleDeliverybill"
        EDIReceiveMsg.KeyID = m_lKeyID
        If Not EDIIf.EDIExecMethod(EDIReceiveMsg, EDIResultMsg) Then
            m_strErrorMsg = " 废弃推送失败，" & EDIResultMsg.ErrorMessage
        Else
            oTrkCarBill.LoadFromDB(m_lKeyID)

            ' CarBillCode is the key MakeWMSCarCode uses to find outbound orders, so clearing it
            ' also breaks that match for this bill.
            oTrkCarBill.CarBillCode = ""
            oTrkCarBill.SaveToDB()
            ShowFrObj()

            PageLockForm()
            m_strErrorMsg = " 废弃推送成功"
        End If
    End Sub

    ''' <summary>
    ''' Pushes the stored record, not unsaved edits on the form. Nothing happens when the load
    ''' fails.
    ''' </summary>
    Private Sub BtnPushWMSCrCode_ServerClick(sender As Object, e As EventArgs) Handles BtnPushWMSCrCode.ServerClick

        If oTrkCarBill.LoadFromDB(m_lKeyID) Then
            MakeWMSCarCode(oTrkCarBill)
        End If

    End Sub

    Private Sub PrvCheck()
        ' Privilege check in slot 0 against the waybill object.
        PageChkPrvObject(0, oTrkCarBill)
    End Sub

    ''' <summary>
    ''' Matches site names by substring with LIKE '%text%' and returns the first SiteNo, or "" when
    ''' nothing matches. An empty input (LinerNameC starting with "-") matches every site and
    ''' returns whichever row comes first.
    ''' </summary>
    Public Function GetLiner(LinnameC As String) As String
        Dim relst As String = ""
        Dim SQL As String = "select  SiteNo from MTSite where SiteNameC like'%" & SqlText(LinnameC) & "%'"
        Dim Dbt As DataTable = G_objService.DB_ExecSelectSQLTable(SQL, False)
        If Dbt.Rows.Count > 0 Then
            relst = Dbt.Rows(0)(0).ToString()
            Return relst
        Else
            Return relst
        End If
    End Function

    ''' <summary>
    ''' Finds outbound orders whose flow number equals the waybill code and writes the car number,
    ''' the DriverNo value as driver name, and the driver mobile into every matching row. When no
    ''' row matches, no alert is shown.
    ''' </summary>
    Public Sub MakeWMSCarCode(ByVal oTrkCarBill As Fennoza.AWTruckMain.TrkCarBill)
        Dim strSQL As String = ""
        Dim objTbl As DataTable = Nothing
        strSQL = ""
        strSQL = strSQL + vbCrLf + "Select "
        strSQL = strSQL + vbCrLf + "	OutPreMainID"
        strSQL = strSQL + vbCrLf + "	,OutPreMainCarNum"
        strSQL = strSQL + vbCrLf + "	,OutPreMainDriverName"
        strSQL = strSQL + vbCrLf + "	,OutPreMainDriverTel "
        strSQL = strSQL + vbCrLf + "From "
        strSQL = strSQL + vbCrLf + "	WMSOutPreMain "
        strSQL = strSQL + vbCrLf + "Where "
        strSQL = strSQL + vbCrLf + "	OutPreMainFlowNo='" & SqlText(oTrkCarBill.CarBillCode) & "'"
        objTbl = G_objService.DB_ExecSelectSQLTable(strSQL, False)

        If objTbl.Rows.Count > 0 Then
            Dim strUpdateSQL As String = ""
            Dim bReturn As Boolean
            strUpdateSQL = ""
            strUpdateSQL = strUpdateSQL + vbCrLf + "Update "
            strUpdateSQL = strUpdateSQL + vbCrLf + "	WMSOutPreMain "
            strUpdateSQL = strUpdateSQL + vbCrLf + "Set "
            strUpdateSQL = strUpdateSQL + vbCrLf + "	OutPreMainCarNum='" & SqlText(oTrkCarBill.CarCode) & "'"
            strUpdateSQL = strUpdateSQL + vbCrLf + "	,OutPreMainDriverName='" & SqlText(oTrkCarBill.DriverNo) & "'"
            strUpdateSQL = strUpdateSQL + vbCrLf + "	,OutPreMainDriverTel='" & SqlText(oTrkCarBill.DriverMobile) & "' "
            strUpdateSQL = strUpdateSQL + vbCrLf + "Where OutPreMainFlowNo='" & SqlText(oTrkCarBill.CarBillCode) & "'"
            bReturn = G_objService.DB_ExecUpdateSQL(strUpdateSQL, False)
            If bReturn Then
                ' The result is shown as an alert script written straight into the response.
                Response.Write("<script >alert('推送成功!');</script>")
            Else

                Response.Write("<script >alert('推送失败!');</script>")
            End If
        End If
    End Sub

    'SQL 字符串值转义
    Private Function SqlText(ByVal strValue As String) As String
        ' Doubles single quotes for use inside quoted SQL literals, so O'Neil becomes O''Neil.
        ' Appending "" turns Nothing into an empty string.
        Return Replace(strValue & "", "'", "''")
    End Function

    '将传入的ID串整理为数字列表
    Private Function SqlIDList(ByVal strIDs As String) As String
        ' Keeps only entries that parse as Long after trimming, so " 7, x ,9" gives "7,9". When
        ' nothing parses it returns "NULL", which gives an IN list that matches no row.
        Dim strResult As String = ""
        Dim lID As Long
        For Each strItem As String In (strIDs & "").Split(","c)
            If Long.TryParse(Trim(strItem), lID) Then
                strResult = strResult & If(strResult = "", "", ",") & lID
            End If
        Next
        If strResult = "" Then strResult = "NULL"
        Return strResult
    End Function
End Class
