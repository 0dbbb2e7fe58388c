Imports System.Data
Imports System.Data.SqlClient
Imports System.Web
Imports System.Math
Imports CalvoBex.Common
Imports Fennoza.CalvoBex
Imports Fennoza.AWConYard

Imports Fennoza.AWB2C
Imports Fennoza.AWFinMain
Imports Fennoza.DorneZo
Imports Fennoza.AWSvcMain
Imports Fennoza.AWTruckMain
Imports Fennoza.AWWMSMain
Imports Fennoza.AWSysPrevlige

Partial Public Class TMSTruckItemUnOpQuantity
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Bill ID and site type are read again from the query string on every request, postbacks
    ''' included, so SaveToDB always works on the car bill named in the URL.
    ''' </summary>
    Dim lMyTrkCarBillID As Integer = 0, lMyOrderBillID As Integer = 0, lMySiteType As Integer = 0

    Dim oTrkStock As New Fennoza.AWTruckMain.TrkStock, oTrkTransItem As New Fennoza.AWTruckMain.TrkTransItem

    ''' <summary>
    ''' Set to 1 once any grid row is saved successfully; it stays 0 when validation fails or no row
    ''' saves.
    ''' </summary>
    Public lok As Integer = 0
    Public strTitle As String = ""
    Private strTransBillID As String
    ''' <summary>
    ''' Runs on every request: it binds the business objects to the shared service, resolves the
    ''' title, fills the grid on first load only, and re-attaches the client key-up scripts each
    ''' time.
    ''' </summary>
    Private Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        '初始化数据
        oTrkStock.SetService(G_objService)
        oTrkTransItem.SetService(G_objService)

        lMyTrkCarBillID = G_objService.SB_MyVal(Request("TrkCarBillID"))

        ' A missing or non-numeric SiteType gives 0 and falls back to 2; only 11 selects the
        ' customer-arrival title.
        lMySiteType = G_objService.SB_MyVal(Request("SiteType"))
        If lMySiteType = 0 Then
            lMySiteType = 2
        End If
        If lMySiteType = 11 Then
            strTitle = "到达客户"
        Else
            strTitle = "运输达到"
        End If

        '初始化空表格
        Dim StrSQL As String = ""
        Dim stables As DataTable = Nothing
        ' On postbacks the grid is not reloaded from the database, so the save handler reads the
        ' rows as they came back from the browser.
        If Not IsPostBack Then
            ' The node date defaults to the current time; MakeStatusCarBill uses it for the order
            ' node entries.
            dtOrderNode9Date.Value = Now()
            '获取该运单发车后的装车清单
            StrSQL = ""
            ' Lists every transport item loaded on this car bill, joined to its order, customer,
            ' customer name and cargo line.
            StrSQL = StrSQL & vbCrLf & "Select "
            StrSQL = StrSQL & vbCrLf & "	TrkTransItem.TrkTransItemID,"
            StrSQL = StrSQL & vbCrLf & "	TrkTransBill.TrkTransBillID,"
            StrSQL = StrSQL & vbCrLf & "	SvcOrderBill.OrderBillID,"
            StrSQL = StrSQL & vbCrLf & "	TrkTransItem.TrkCargoItemID,"
            StrSQL = StrSQL & vbCrLf & "	TrkCargoItem.TrkCargoName,"
            StrSQL = StrSQL & vbCrLf & "	TrkCargoItem.CargoItemPerWT,"
            StrSQL = StrSQL & vbCrLf & "	SvcOrderBill.OrderBillCode,"
            StrSQL = StrSQL & vbCrLf & "	SvcOrderBill.SubOrderBillCode,"
            StrSQL = StrSQL & vbCrLf & "	SvcOrderCustomer.CustomerCode,"
            StrSQL = StrSQL & vbCrLf & "	MTObject.ObjectNameC,"
            ' Net received amounts subtract earlier damaged and returned amounts, with NULL
            ' treated as 0. For example, 10 arrived, 2 damaged and 1 returned show as 7.
            StrSQL = StrSQL & vbCrLf & "	TransArriQty-Isnull(TransItemBadQty,0)-Isnull(TransItemSmallQty,0) As Qty,"
            StrSQL = StrSQL & vbCrLf & "	TransArriWT-Isnull(TransItemBadWT,0)-Isnull(TransItemSmallWT,0) As WT,"
            StrSQL = StrSQL & vbCrLf & "	TransArriVol-Isnull(TransItemBadVol,0)-Isnull(TransItemSmallVol,0) As Vol,"
            StrSQL = StrSQL & vbCrLf & "	TrkTransItem.TransItemSmallQty,"
            StrSQL = StrSQL & vbCrLf & "	TrkTransItem.TransItemSmallWT,"
            StrSQL = StrSQL & vbCrLf & "	TrkTransItem.TransItemSmallVol,"
            StrSQL = StrSQL & vbCrLf & "	TrkCarBill.LocDestNo"
            StrSQL = StrSQL & vbCrLf & "From"
            StrSQL = StrSQL & vbCrLf & "	TrkCarBill Inner Join TrkTransBill On TrkCarBill.TrkCarBillID = TrkTransBill.TrkCarBillID"
            StrSQL = StrSQL & vbCrLf & "	Inner Join TrkTransItem On TrkTransBill.TrkTransBillID = TrkTransItem.TrkTransBillID"
            StrSQL = StrSQL & vbCrLf & "	Inner Join SvcOrderBill On TrkTransBill.OrderBillID = SvcOrderBill.OrderBillID"
            StrSQL = StrSQL & vbCrLf & "	Inner Join SvcOrderCustomer On SvcOrderBill.OrderCustomerID = SvcOrderCustomer.OrderCustomerID"
            StrSQL = StrSQL & vbCrLf & "	Inner Join MTObject On SvcOrderCustomer.CustomerNo = MTObject.ObjectNo"
            StrSQL = StrSQL & vbCrLf & "	Inner Join TrkCargoItem On TrkTransItem.TrkCargoItemID = TrkCargoItem.TrkCargoItemID"
            StrSQL = StrSQL & vbCrLf & "Where "
            ' The ID is an Integer, so it enters the query text as a plain number; 0 from a
            ' missing parameter matches no car bill.
            StrSQL = StrSQL & vbCrLf & "	TrkCarBill.TrkCarBillID = " & lMyTrkCarBillID

            stables = G_objService.DB_ExecSelectSQLTable(StrSQL, False)
            ' With no rows the grid stays empty, and the save handler's loop then has nothing to
            ' check or save.
            If stables.Rows.Count > 0 Then
                For i As Integer = 0 To stables.Rows.Count - 1

                    ' Rows are added in step with the table, so grid row i holds table row i.
                    CtlGridEdit1.AddRow()
                    '对象
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TrkTransItemID")) = G_objService.SB_MyVal(stables.Rows(i)("TrkTransItemID"))
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("OrderBillID")) = G_objService.SB_MyTrim(stables.Rows(i)("OrderBillID"))
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TrkCargoItemID")) = G_objService.SB_MyTrim(stables.Rows(i)("TrkCargoItemID"))
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("OrderBillCode")) = G_objService.SB_MyTrim(stables.Rows(i)("OrderBillCode"))
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("SubOrderBillCode")) = G_objService.SB_MyTrim(stables.Rows(i)("SubOrderBillCode"))
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("CustomerCode")) = G_objService.SB_MyTrim(stables.Rows(i)("CustomerCode"))
                    ' The CustomerNo column shows the customer's display name, not the customer
                    ' number.
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("CustomerNo")) = G_objService.SB_MyTrim(stables.Rows(i)("ObjectNameC"))
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TrkCargoName")) = G_objService.SB_MyTrim(stables.Rows(i)("TrkCargoName"))
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("CargoItemPerWT")) = G_objService.SB_MyTrim(stables.Rows(i)("CargoItemPerWT"))
                    ' The net figures go into the TransArri columns, which the save validation
                    ' uses as the upper limit for each return amount.
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransArriQty")) = G_objService.SB_MyVal(stables.Rows(i)("Qty"))
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransArriWT")) = G_objService.SB_MyVal(stables.Rows(i)("WT"))
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransArriVol")) = G_objService.SB_MyVal(stables.Rows(i)("Vol"))

                Next
            End If
        End If

        ' Each string binds an onkeyup handler that receives the row placeholder and the column
        ' indexes of the received, returned and per-unit-weight cells.
        Dim strDjsData As String = "onkeyup|OnGridTotalQty(%ROW%," & CtlGridEdit1.CvtColNameToIdx("TransArriQty") & "," & CtlGridEdit1.CvtColNameToIdx("TransItemSmallQty") & "," & CtlGridEdit1.CvtColNameToIdx("CargoItemPerWT") & ")"
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("Qty")) = strDjsData
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("TransItemSmallQty")) = strDjsData
        ' CargoItemPerWT is assigned three times; the last assignment binds the quantity, weight
        ' and volume handlers together on that column.
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("CargoItemPerWT")) = strDjsData

        Dim strTmp As String = "onkeyup|OnGridTotalWT(%ROW%," & CtlGridEdit1.CvtColNameToIdx("TransArriWT") & "," & CtlGridEdit1.CvtColNameToIdx("TransItemSmallWT") & "," & CtlGridEdit1.CvtColNameToIdx("CargoItemPerWT") & ")"
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("WT")) = strTmp
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("TransItemSmallWT")) = strTmp
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("CargoItemPerWT")) = strTmp

        Dim strTmpVol As String = "onkeyup|OnGridTotalVol(%ROW%," & CtlGridEdit1.CvtColNameToIdx("TransArriVol") & "," & CtlGridEdit1.CvtColNameToIdx("TransItemSmallVol") & "," & CtlGridEdit1.CvtColNameToIdx("CargoItemPerWT") & ")"
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("Vol")) = strTmpVol
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("TransItemSmallVol")) = strTmpVol
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("CargoItemPerWT")) = strDjsData & "," & strTmp.Replace("onkeyup|", "") & "," & strTmpVol.Replace("onkeyup|", "")

        ' Button text and tooltip are looked up by caption ID, so they follow the configured
        ' caption texts rather than fixed strings.
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)

    End Sub

    ''' <summary>
    ''' Checks every row before any write, so a single bad row stops the whole save and no item is
    ''' updated.
    ''' </summary>
    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        '检查数据
        For r As Integer = 0 To CtlGridEdit1.Rows - 1
            '退包件数不允许超过签收件数
            If CtlGridEdit1.CellData(r, CtlGridEdit1.CvtColNameToIdx("TransItemSmallQty")) > 0 And CtlGridEdit1.CellData(r, CtlGridEdit1.CvtColNameToIdx("TransArriQty")) < CtlGridEdit1.CellData(r, CtlGridEdit1.CvtColNameToIdx("TransItemSmallQty")) Then
                ' The loop does not stop at the first failure; later failures overwrite the
                ' message, so only the last one found is shown.
                m_strErrorMsg = "退包件数不允许超过签收件数"
            End If
            '退包重量不允许超过签收重量
            If CtlGridEdit1.CellData(r, CtlGridEdit1.CvtColNameToIdx("TransItemSmallWT")) > 0 And CtlGridEdit1.CellData(r, CtlGridEdit1.CvtColNameToIdx("TransArriWT")) < CtlGridEdit1.CellData(r, CtlGridEdit1.CvtColNameToIdx("TransItemSmallWT")) Then
                m_strErrorMsg = "退包重量不允许超过签收重量"
            End If
            '退包体积不允许超过签收体积
            If CtlGridEdit1.CellData(r, CtlGridEdit1.CvtColNameToIdx("TransItemSmallVol")) > 0 And CtlGridEdit1.CellData(r, CtlGridEdit1.CvtColNameToIdx("TransArriVol")) < CtlGridEdit1.CellData(r, CtlGridEdit1.CvtColNameToIdx("TransItemSmallVol")) Then
                m_strErrorMsg = "退包体积不允许超过签收体积"
            End If
        Next
        '保存数据
        If m_strErrorMsg.Length > 0 Then
            ' Any message left by the checks above stops the save before SaveToDB.
            Exit Sub
        End If

        SaveToDB()


    End Sub

    ''' <summary>
    ''' For each grid row that belongs to the car bill, it records the returned amounts, then files
    ''' an incident note and writes an audit entry; a failing row does not stop later rows.
    ''' </summary>
    Private Sub SaveToDB()
        Dim row As Integer
        ' A zero ID (missing parameter) or a car bill that cannot be loaded leaves the page
        ' unchanged, with no message and lok at 0.
        If lMyTrkCarBillID > 0 Then
            Dim oTrkCarBill As New Fennoza.AWTruckMain.TrkCarBill
            oTrkCarBill.SetService(G_objService)
            If oTrkCarBill.LoadFromDB(lMyTrkCarBillID) Then
                Dim oFinFee As New Fennoza.AWFinMain.FinFee
                oFinFee.SetService(G_objService)

                Dim i As Integer = 0
                Dim rowcount As Integer = 0
                Dim lTrkTransItemID As Integer = 0
                Dim StrSQL = ""
                ' Fresh list of this car bill's items, read from the database at save time, used
                ' to vet each posted grid row.
                StrSQL = "Select TrkTransItem.TrkTransItemID, TrkTransBill.OrderBillID, TrkTransItem.TrkCargoItemID From TrkTransBill Inner Join TrkTransItem On TrkTransBill.TrkTransBillID = TrkTransItem.TrkTransBillID Where TrkTransBill.TrkCarBillID = " & lMyTrkCarBillID
                Dim tCarBillItems As DataTable = G_objService.DB_ExecSelectSQLTable(StrSQL, False)
                For row = 0 To CtlGridEdit1.Rows - 1

                    ' Rows whose item, order and cargo IDs do not all match a current item of this
                    ' car bill are skipped without a message.
                    If Not IsCarBillItem(tCarBillItems, row) Then
                        Continue For
                    End If

                    '更新客户库存数量重量
                    lTrkTransItemID = CtlGridEdit1.CellData(row, CtlGridEdit1.CvtColNameToIdx("TrkTransItemID"))
                    ' Quantity is read as Double and weight and volume as Decimal, through
                    ' implicit conversion of the cell values.
                    Dim decTransItemSmallQty As Double = CtlGridEdit1.CellData(row, CtlGridEdit1.CvtColNameToIdx("TransItemSmallQty"))
                    Dim decTransItemSmallWT As Decimal = CtlGridEdit1.CellData(row, CtlGridEdit1.CvtColNameToIdx("TransItemSmallWT"))
                    Dim decTransItemSmallVol As Decimal = CtlGridEdit1.CellData(row, CtlGridEdit1.CvtColNameToIdx("TransItemSmallVol"))


                    ' MakeUnpacking reports success as a Boolean. On False its ErrorMessage is
                    ' appended to the message, and later successful rows leave that message in place.
                    If Not oTrkTransItem.MakeUnpacking(lTrkTransItemID, decTransItemSmallQty, decTransItemSmallWT, decTransItemSmallVol) Then
                        m_strErrorMsg = "Save Data Error! " & oTrkTransItem.ErrorMessage
                    Else
                        '添加客户库存事件
                        Call MakeTrkAccident(lMyTrkCarBillID, row)

                        ' Audit text joins the three amounts without separators, for example
                        ' 退包件数:2退包重量:30退包体积:0.5.
                        Dim Str As String = "退包件数:" & decTransItemSmallQty & "退包重量:" & decTransItemSmallWT & "退包体积:" & decTransItemSmallVol
                        Call log(G_objService, Str, lMyTrkCarBillID, G_objService.SB_MyVal(CtlGridEdit1.CellData(row, CtlGridEdit1.CvtColNameToIdx("OrderBillID"))))

                        ' lok reflects the most recent successful row; the success message is set
                        ' only while no earlier row has failed.
                        If m_strErrorMsg.Length = 0 OrElse m_strErrorMsg = "Save Successfully" Then
                            m_strErrorMsg = "Save Successfully"
                        End If
                        lok = 1

                    End If
                Next

            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when one row of the table matches all three IDs of the grid row. For
    ''' example, grid IDs 15, 8 and 3 need a table row with exactly 15, 8 and 3. A Nothing table
    ''' rejects every row.
    ''' </summary>
    Private Function IsCarBillItem(ByVal tItems As DataTable, ByVal row As Integer) As Boolean
        If tItems Is Nothing Then
            Return False
        End If
        ' SB_MyVal turns the cell text into numbers, so blank or non-numeric cells compare as 0
        ' against the table's values.
        Dim lItemID As Integer = G_objService.SB_MyVal(CtlGridEdit1.CellData(row, CtlGridEdit1.CvtColNameToIdx("TrkTransItemID")))
        Dim lOrderID As Integer = G_objService.SB_MyVal(CtlGridEdit1.CellData(row, CtlGridEdit1.CvtColNameToIdx("OrderBillID")))
        Dim lCargoID As Integer = G_objService.SB_MyVal(CtlGridEdit1.CellData(row, CtlGridEdit1.CvtColNameToIdx("TrkCargoItemID")))
        For Each r As DataRow In tItems.Rows
            If G_objService.SB_MyVal(r("TrkTransItemID")) = lItemID AndAlso G_objService.SB_MyVal(r("OrderBillID")) = lOrderID AndAlso G_objService.SB_MyVal(r("TrkCargoItemID")) = lCargoID Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' The parameter is ByRef and hides the page field of the same name; callers pass the bill to
    ''' update.
    ''' </summary>
    Private Sub MakeStatusCarBill(ByRef lMyTrkCarBillID As Integer)
        Dim oTrkCarBill_Status As New Fennoza.AWTruckMain.TrkCarBill_Status
        oTrkCarBill_Status.SetService(G_objService)
        Dim strTmpSQL As String = ""
        Dim Stable As DataTable = Nothing
        ' Sets the car bill status to 80. The node, trace and order updates below run only if this
        ' update reports success.
        strTmpSQL = "Update TrkCarBill Set CarBillStatus=" & 80 & " Where TrkCarBillID=" & lMyTrkCarBillID
        If G_objService.DB_ExecUpdateSQL(strTmpSQL, False) Then

            Dim oSvcOrderNode As New Fennoza.AWTruckMain.SvcOrderNode '客户反馈只有发车落地节点
            oSvcOrderNode.SetService(G_objService)
            ' Order ID -1 with the car bill ID saves a type 6 node for the car bill itself, dated
            ' from the date control.
            oSvcOrderNode.MakeEachSave(-1, lMyTrkCarBillID, 6, dtOrderNode9Date.Value, "")

            Dim oTrkTrace As New Fennoza.AWTruckMain.TrkTrace
            oTrkTrace.SetService(G_objService)
            ' ClearData resets the trace object before its fields are filled, so it is saved as a
            ' new trace record.
            oTrkTrace.ClearData(False)
            oTrkTrace.TraceAddress = "干线到站 " & Now().ToString("yyyy-MM-dd HH:mm:ss")
            oTrkTrace.TrkCarBillID = lMyTrkCarBillID
            oTrkTrace.MakingDate = Now()
            oTrkTrace.ShowDate = Now()
            oTrkTrace.CurrCBLStatus = 2
            ' The maker is taken from login parameter 101, as in the incident and audit records.
            oTrkTrace.MakingPersonNo = G_objService.LG_GetParaStr(101)
            oTrkTrace.SaveToDB()

            '获取该运单下的所有子单并更新状态
            strTmpSQL = ""
            strTmpSQL = "Select OrderBillID From TrkTransBill where TrkCarBillID=" & lMyTrkCarBillID
            Stable = G_objService.DB_ExecSelectSQLTable(strTmpSQL, False)
            If Stable.Rows.Count > 0 Then
                For i As Integer = 0 To Stable.Rows.Count - 1
                    ' Each order on the car bill gets status 80 and its own type 6 node, with -1
                    ' in place of the car bill ID.
                    oTrkCarBill_Status.SubMakeOrderBillStatus(Stable.Rows(i)("OrderBillID"), 80)
                    oSvcOrderNode.MakeEachSave(Stable.Rows(i)("OrderBillID"), -1, 6, dtOrderNode9Date.Value, "")
                Next

            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds one incident note for grid row i from its cargo line and return amounts; nothing is
    ''' saved if the cargo line cannot be loaded.
    ''' </summary>
    Private Sub MakeTrkAccident(ByVal lMyTrkCarBillID As Integer, ByVal i As Integer)
        Dim oCargoItem As New Fennoza.AWTruckMain.TrkCargoItem
        oCargoItem.SetService(G_objService)
        Dim oTrkAccident As New Fennoza.AWTruckMain.TrkAccident
        oTrkAccident.SetService(G_objService)
        If oCargoItem.LoadFromDB(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TrkCargoItemID"))) Then
            oTrkAccident.ClearData(False)
            oTrkAccident.TrkCarBillID = lMyTrkCarBillID
            oTrkAccident.OrderBillID = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("OrderBillID"))
            oTrkAccident.AcdEventNo = 4 '节点事件类型:0:常规事件:1、风险管控:2、货物问题:3、反馈签样:4、其他：
            oTrkAccident.MakingDate = Now()
            oTrkAccident.MakingPersonNo = G_objService.LG_GetParaStr(101)
            oTrkAccident.AcdDescription = "运输"
            ' Each later non-empty code is added to the analysis text after the cargo name.
            oTrkAccident.AcdAnalysis = "货物 (" & oCargoItem.TrkCargoName & ") 退包 "
            If Not oCargoItem.UnNo.Length <= 0 Then
                oTrkAccident.AcdAnalysis &= "厂商 (" & oCargoItem.UnNo & ") "
            End If
            If Not oCargoItem.CargoItemCodeNo.Length <= 0 Then
                oTrkAccident.AcdAnalysis &= "车皮号 (" & oCargoItem.CargoItemCodeNo & ") "
            End If
            ' With a positive return quantity, the description becomes 运输退包登记 and all three
            ' amounts are appended. Otherwise it is 运输登记 with no amounts.
            If CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemSmallQty")) > 0 Then
                oTrkAccident.AcdDescription += "退包"
                oTrkAccident.AcdAnalysis = oTrkAccident.AcdAnalysis & " 退包件数：" & CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemSmallQty")) & ""
                oTrkAccident.AcdAnalysis = oTrkAccident.AcdAnalysis & " 退包重量：" & CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemSmallWT")) & ""
                oTrkAccident.AcdAnalysis = oTrkAccident.AcdAnalysis & " 退包体积：" & CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemSmallVol")) & ""
            End If
            oTrkAccident.AcdDescription += "登记"
            ' Any negative value among these cells returns before SaveToDB, so that row gets no
            ' incident record, while SaveToDB still writes its audit entry.
            If CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemBadQty")) < 0 Or CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemBadWT")) < 0 Or CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemSmallQty")) < 0 Then
                Exit Sub
            End If
            oTrkAccident.SaveToDB()
        End If
    End Sub

    ''' <summary>
    ''' The G_objService parameter hides the page member of the same name; the audit record is bound
    ''' to the service that is passed in.
    ''' </summary>
    Sub log(ByVal G_objService As CalvoBex.SysServer,
            ByVal strOperateNote As String, ByVal lTrkCarBillID As Integer,
            ByVal lOrderBillID As Integer)

        Dim oAccLog As New Fennoza.AWSysPrevlige.SysAccLog
        oAccLog.SetService(G_objService)
        oAccLog.OperateDate = Now()
        ' Each audit entry carries the current time, the operator from login parameter 101 and the
        ' car bill and order it concerns.
        oAccLog.OperatePersonNo = G_objService.LG_GetParaStr(101)
        oAccLog.OperateNote = strOperateNote
        oAccLog.TrkCarBillID = lTrkCarBillID
        oAccLog.OrderBillID = lOrderBillID
        oAccLog.SaveToDB()
    End Sub
End Class
