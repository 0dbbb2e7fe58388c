' Records a truck bill's arrival. On first load it fills an editable grid with every transport
' item of the car bill named by the TrkCarBillID query value; users then enter damaged (Bad) and
' missing (Small) quantity, weight and volume. On save, BtnSave_ServerClick reloads the planned
' amounts and keys from the database through RefreshItemsFromCarBill and rejects damage above the
' loaded amounts. SaveToDB then books each row into stock through TrkStock and hands it to
' MakeTrkAccident. Once every row succeeds, MakeStatusCarBill moves the car bill and its order
' bills to status 80 and writes node and trace records.
Imports Fennoza.AWTruckMain
Imports Fennoza.AWFinMain
Imports System.Web.UI

Public Class TMSTruckSigendQuantity
    Inherits WelraVio.SysPageBase

    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents dtOrderNode9Date As Global.WelraVio.CustomControls.CtlDate
    Protected WithEvents CtlGridEdit1 As Global.WelraVio.CustomControls.CtlGridEdit
    Protected WithEvents BtnSave1 As Global.WelraVio.CustomControls.CtlButton
    Protected WithEvents BtnSave As Global.System.Web.UI.HtmlControls.HtmlInputButton

    ''' <summary>
    ''' Read from the query string on every request, postbacks included, so the save path always
    ''' acts on the car bill in the current URL.
    ''' </summary>
    Private lMyTrkCarBillID As Integer = 0
    Private lMyOrderBillID As Integer = 0
    ''' <summary>
    ''' A missing or zero SiteType becomes 2. The value 11 changes the title, forces LocDestNo to
    ''' "0002" on every row at first load, and adds a notification push after the status change.
    ''' </summary>
    Private lMySiteType As Integer = 0
    ''' <summary>
    ''' Bound to the shared service in Page_Load; SaveToDB relies on that binding when it calls
    ''' MakeStkInTransItem.
    ''' </summary>
    Dim oTrkStock As TrkStock = New TrkStock()
    Dim oTrkTransItem As TrkTransItem = New TrkTransItem()

    ''' <summary>
    ''' Starts at 0 and is set to 1 as soon as any row is stored in SaveToDB, even if a later row
    ''' then fails.
    ''' </summary>
    Public lok As Integer = 0
    ''' <summary>
    ''' Chosen in Page_Load from lMySiteType on every request.
    ''' </summary>
    Public strTitle As String = ""
    Private strTransBillID As String

    ''' <summary>
    ''' Services are bound and query values parsed before the IsPostBack branch, so the save
    ''' handlers that run after Load see them set.
    ''' </summary>
    Private Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        oTrkStock.SetService(G_objService)
        oTrkTransItem.SetService(G_objService)

        lMyTrkCarBillID = G_objService.SB_MyVal(Request("TrkCarBillID"))
        lMySiteType = G_objService.SB_MyVal(Request("SiteType"))
        If lMySiteType = 0 Then
            lMySiteType = 2
        End If

        If lMySiteType = 11 Then
            strTitle = "到达客户"
        Else
            strTitle = "运输达到"
        End If

        Dim strSql As String = ""
        Dim dt As DataTable = Nothing

        ' The grid is filled only on first load; on postback it is not refilled, so the values the
        ' user typed are what the save handlers read.
        If Page.IsPostBack = False Then
            ' Default arrival time; MakeStatusCarBill later passes this control's value to the
            ' order-node records and to the site-11 push.
            dtOrderNode9Date.Value = Now()
            strSql = ""
            ' Each result row is one TrkTransItem under the car bill. Because every join is inner,
            ' an item lacking a cargo item, order, customer or matching MTObject is left out of
            ' the grid.
            strSql = strSql & vbCrLf & "Select "
            strSql = strSql & vbCrLf & "	TrkTransItem.TrkTransItemID,"
            strSql = strSql & vbCrLf & "	TrkTransBill.TrkTransBillID,"
            strSql = strSql & vbCrLf & "	SvcOrderBill.OrderBillID,"
            strSql = strSql & vbCrLf & "	TrkTransItem.TrkCargoItemID,"
            strSql = strSql & vbCrLf & "	SvcOrderBill.OrderBillCode,"
            strSql = strSql & vbCrLf & "	SvcOrderBill.SubOrderBillCode,"
            strSql = strSql & vbCrLf & "	SvcOrderCustomer.CustomerCode,"
            strSql = strSql & vbCrLf & "	MTObject.ObjectNameC,"
            strSql = strSql & vbCrLf & "	IsNull(TrkTransItem.TransItemQty,0) As TransItemQty,"
            strSql = strSql & vbCrLf & "	IsNull(TrkTransItem.TransItemVol,0) As TransItemVol,"
            strSql = strSql & vbCrLf & "	IsNull(TrkTransItem.TransItemWT,0) As TransItemWT,"
            strSql = strSql & vbCrLf & "	IsNull(TrkTransItem.TransItemBadQty,0) As TransItemBadQty,"
            strSql = strSql & vbCrLf & "	IsNull(TrkTransItem.TransItemBadWT,0) As TransItemBadWT,"
            strSql = strSql & vbCrLf & "	IsNull(TrkTransItem.TransItemBadVol,0) As TransItemBadVol,"
            strSql = strSql & vbCrLf & "	IsNull(TrkTransItem.TransItemSmallQty,0) As TransItemSmallQty,"
            strSql = strSql & vbCrLf & "	IsNull(TrkTransItem.TransItemSmallWT,0) As TransItemSmallWT,"
            strSql = strSql & vbCrLf & "	IsNull(TrkTransItem.TransItemSmallVol,0) As TransItemSmallVol,"
            strSql = strSql & vbCrLf & "	TrkCarBill.LocDestNo"
            strSql = strSql & vbCrLf & "	,TrkCargoItem.CargoItemPerWT"
            strSql = strSql & vbCrLf & "From"
            strSql = strSql & vbCrLf & "	TrkCarBill Inner Join TrkTransBill On TrkCarBill.TrkCarBillID = TrkTransBill.TrkCarBillID"
            strSql = strSql & vbCrLf & "	Inner Join TrkTransItem On TrkTransBill.TrkTransBillID = TrkTransItem.TrkTransBillID"
            strSql = strSql & vbCrLf & "	inner join TrkCargoItem On TrkTransItem.TrkCargoItemID =TrkCargoItem.TrkCargoItemID"
            strSql = strSql & vbCrLf & "	Inner Join SvcOrderBill On TrkTransBill.OrderBillID = SvcOrderBill.OrderBillID"
            strSql = strSql & vbCrLf & "	Inner Join SvcOrderCustomer On SvcOrderBill.OrderCustomerID = SvcOrderCustomer.OrderCustomerID"
            strSql = strSql & vbCrLf & "	Inner Join MTObject On SvcOrderCustomer.CustomerNo = MTObject.ObjectNo"
            strSql = strSql & vbCrLf & "Where "
            strSql = strSql & vbCrLf & "	TrkCarBill.TrkCarBillID = " & lMyTrkCarBillID

            ' An empty result leaves the grid with no rows, and the loop below is skipped.
            dt = G_objService.DB_ExecSelectSQLTable(strSql, False)

            Dim i As Integer
            If dt.Rows.Count > 0 Then
                For i = 0 To dt.Rows.Count - 1
                    CtlGridEdit1.AddRow()

                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TrkTransItemID")) = G_objService.SB_MyVal(dt.Rows(i)("TrkTransItemID"))
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("OrderBillID")) = G_objService.SB_MyTrim(dt.Rows(i)("OrderBillID"))
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TrkCargoItemID")) = G_objService.SB_MyTrim(dt.Rows(i)("TrkCargoItemID"))
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("OrderBillCode")) = G_objService.SB_MyTrim(dt.Rows(i)("OrderBillCode"))
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("SubOrderBillCode")) = G_objService.SB_MyTrim(dt.Rows(i)("SubOrderBillCode"))
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("CustomerCode")) = G_objService.SB_MyTrim(dt.Rows(i)("CustomerCode"))
                    ' The grid column named CustomerNo receives MTObject.ObjectNameC, not a code.
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("CustomerNo")) = G_objService.SB_MyTrim(dt.Rows(i)("ObjectNameC"))

                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemQty")) = G_objService.SB_MyVal(dt.Rows(i)("TransItemQty"))
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemWT")) = G_objService.SB_MyVal(dt.Rows(i)("TransItemWT"))
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemVol")) = G_objService.SB_MyVal(dt.Rows(i)("TransItemVol"))

                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemBadQty")) = G_objService.SB_MyVal(dt.Rows(i)("TransItemBadQty"))
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemBadWT")) = G_objService.SB_MyVal(dt.Rows(i)("TransItemBadWT"))
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemBadVol")) = G_objService.SB_MyVal(dt.Rows(i)("TransItemBadVol"))

                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemSmallQty")) = G_objService.SB_MyVal(dt.Rows(i)("TransItemSmallQty"))
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemSmallWT")) = G_objService.SB_MyVal(dt.Rows(i)("TransItemSmallWT"))
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemSmallVol")) = G_objService.SB_MyVal(dt.Rows(i)("TransItemSmallVol"))

                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("LocDestNo")) = G_objService.SB_MyTrim(dt.Rows(i)("LocDestNo"))
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("CargoItemPerWT")) = G_objService.SB_MyVal(dt.Rows(i)("CargoItemPerWT"))
                    If lMySiteType = 11 Then
                        CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("LocDestNo")) = "0002"
                    End If
                    ' Builds a comma list of TrkTransBillID in row order. Several items can share
                    ' one bill, so rows from bills 7, 7 and 9 give "7,7,9".
                    If i = 0 Then
                        strTransBillID = G_objService.SB_MyTrim(dt.Rows(i)("TrkTransBillID"))
                    Else
                        strTransBillID = strTransBillID & "," & G_objService.SB_MyTrim(dt.Rows(i)("TrkTransBillID"))
                    End If

                Next

            End If

        End If

        ' The attribute text has the form "event|script". Column indexes are resolved here on the
        ' server, so the client function receives positions rather than names; this is rebuilt on
        ' every load, postbacks included.
        Dim strAttScript As String = "onkeyup|OnGridTotalBadQty(%ROW%," & CtlGridEdit1.CvtColNameToIdx("TransItemBadQty") & "," & CtlGridEdit1.CvtColNameToIdx("TransItemBadWT") & "," & CtlGridEdit1.CvtColNameToIdx("CargoItemPerWT") & ")"
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("TransItemBadQty")) = strAttScript
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("TransItemBadWT")) = strAttScript
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("CargoItemPerWT")) = strAttScript
        Dim strAttScript1 As String = "onkeyup|OnGridTotalSmallQty(%ROW%," & CtlGridEdit1.CvtColNameToIdx("TransItemSmallQty") & "," & CtlGridEdit1.CvtColNameToIdx("TransItemSmallWT") & "," & CtlGridEdit1.CvtColNameToIdx("CargoItemPerWT") & ")"
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("TransItemSmallQty")) = strAttScript1
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("TransItemSmallWT")) = strAttScript1
        ' Replaces the value set two steps above. CargoItemPerWT gets both calls joined by a comma
        ' after the second "onkeyup|" prefix is stripped, e.g.
        ' "onkeyup|OnGridTotalBadQty(%ROW%,a,b,c),OnGridTotalSmallQty(%ROW%,d,e,c)".
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("CargoItemPerWT")) = strAttScript & "," & strAttScript1.Replace("onkeyup|", "")

        ' The button caption and tooltip come from field-caption lookups by numeric id.
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)

    End Sub


    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        'SET DATA TO SAVE
        '保存之前检查数据的正确性
        If RefreshItemsFromCarBill() = False Then
            m_strErrorMsg = "明细不属于该运输单，无法保存"
            Exit Sub
        End If

        Dim i As Integer = 0
        ' Each check only sets the message and the loop keeps going, so the message from the last
        ' failing check is the one shown. A row with 10 loaded and 12 damaged fails; a damage
        ' value of 0 never fails because of the > 0 guard.
        For i = 0 To CtlGridEdit1.Rows - 1
            If CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemBadQty")) > 0 And CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemQty")) < CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemBadQty")) Then
                m_strErrorMsg = "货损件数不允许超过配载件数"

            End If

            If CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemBadWT")) > 0 And CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemWT")) < CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemBadWT")) Then
                m_strErrorMsg = "货损重量不允许超过配载重量"

            End If

            If CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemBadVol")) > 0 And CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemVol")) < CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemBadVol")) Then
                m_strErrorMsg = "货损体积不允许超过配载体积"

            End If

        Next

        ' Saving happens only if no check set a message.
        If m_strErrorMsg.Length > 0 Then Exit Sub

        SaveToDB()

    End Sub

    ''' <summary>
    ''' Returns False as soon as a grid row's TrkTransItemID is not among the items of this car
    ''' bill. A non-numeric ID becomes 0 and finds no match. Otherwise it overwrites the ID, order,
    ''' cargo and planned amount columns with database values. The Bad, Small and LocDestNo columns
    ''' keep what the user entered, and rows before a failing row stay rewritten.
    ''' </summary>
    Private Function RefreshItemsFromCarBill() As Boolean
        Dim strSql As String = ""
        strSql = strSql & vbCrLf & "Select "
        strSql = strSql & vbCrLf & "	TrkTransItem.TrkTransItemID,"
        strSql = strSql & vbCrLf & "	TrkTransBill.OrderBillID,"
        strSql = strSql & vbCrLf & "	TrkTransItem.TrkCargoItemID,"
        strSql = strSql & vbCrLf & "	IsNull(TrkTransItem.TransItemQty,0) As TransItemQty,"
        strSql = strSql & vbCrLf & "	IsNull(TrkTransItem.TransItemVol,0) As TransItemVol,"
        strSql = strSql & vbCrLf & "	IsNull(TrkTransItem.TransItemWT,0) As TransItemWT"
        strSql = strSql & vbCrLf & "From"
        strSql = strSql & vbCrLf & "	TrkTransBill Inner Join TrkTransItem On TrkTransBill.TrkTransBillID = TrkTransItem.TrkTransBillID"
        strSql = strSql & vbCrLf & "Where "
        ' The lookup joins only the transport bill and item, so it can match any item of the car
        ' bill, not only those the first-load query showed.
        strSql = strSql & vbCrLf & "	TrkTransBill.TrkCarBillID = " & lMyTrkCarBillID

        Dim dt As DataTable = G_objService.DB_ExecSelectSQLTable(strSql, False)
        Dim i As Integer
        For i = 0 To CtlGridEdit1.Rows - 1
            Dim lItemID As Integer = G_objService.SB_MyVal(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TrkTransItemID")))
            ' The filter expression is built from a value already passed through SB_MyVal. Only
            ' the first match is used.
            Dim dr() As DataRow = dt.Select("TrkTransItemID = " & lItemID)
            If dr.Length = 0 Then Return False

            CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TrkTransItemID")) = G_objService.SB_MyVal(dr(0)("TrkTransItemID"))
            CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("OrderBillID")) = G_objService.SB_MyTrim(dr(0)("OrderBillID"))
            CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TrkCargoItemID")) = G_objService.SB_MyTrim(dr(0)("TrkCargoItemID"))
            CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemQty")) = G_objService.SB_MyVal(dr(0)("TransItemQty"))
            CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemWT")) = G_objService.SB_MyVal(dr(0)("TransItemWT"))
            CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemVol")) = G_objService.SB_MyVal(dr(0)("TransItemVol"))
        Next
        Return True
    End Function

    ''' <summary>
    ''' Acts only for a positive car bill ID. A bill that fails to load ends the save without
    ''' setting a message. A loaded bill must have CarBillStatus 50, otherwise the status error is
    ''' shown and nothing is written.
    ''' </summary>
    Private Sub SaveToDB()
        'SAVE CURRENT DATA TO DB

        If lMyTrkCarBillID > 0 Then
            Dim oTrkCarBill As New TrkCarBill

            oTrkCarBill.SetService(G_objService)
            If oTrkCarBill.LoadFromDB(lMyTrkCarBillID) = True Then
                If oTrkCarBill.CarBillStatus <> 50 Then
                    m_strErrorMsg = "状态不为在途，无法进行到站处理!"
                    Exit Sub
                End If
            Else
                Exit Sub
            End If

            Dim oFinFee As New Fennoza.AWFinMain.FinFee
            oFinFee.SetService(G_objService)
            Dim i As Integer = 0
            Dim lOrderBillID As Integer = 0
            Dim lTrkTransItemID As Integer = 0
            Dim lTrkCargoItemID As Integer = 0
            Dim dTransItemQty As Double
            Dim dTransItemVol As Double
            Dim dTransItemWT As Double
            Dim dTransItemBadQty As Double
            Dim dTransItemBadWT As Double
            Dim dTransItemBadVol As Double
            Dim dTransItemSmallQty As Double
            Dim dTransItemSmallWT As Decimal
            Dim dTransItemSmallVol As Decimal
            Dim strLocDestNo As String = ""

            ' Rows are stored one at a time. The first failing MakeStkInTransItem stops the loop,
            ' leaving earlier rows stored and the bill status unchanged. With no grid rows the
            ' loop is skipped and the status change below still runs.
            For i = 0 To CtlGridEdit1.Rows - 1
                ' Grid cells are assigned straight into typed locals, so each value relies on
                ' implicit conversion of the cell content.
                lTrkTransItemID = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TrkTransItemID"))
                lOrderBillID = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("OrderBillID"))
                lTrkCargoItemID = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TrkCargoItemID"))

                dTransItemQty = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemQty"))
                dTransItemVol = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemVol"))
                dTransItemWT = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemWT"))

                dTransItemBadQty = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemBadQty"))
                dTransItemBadWT = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemBadWT"))
                dTransItemBadVol = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemBadVol"))


                dTransItemSmallQty = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemSmallQty"))
                dTransItemSmallWT = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemSmallWT"))
                dTransItemSmallVol = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemSmallVol"))

                strLocDestNo = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("LocDestNo"))
                ' The argument order is location, site type, item, then Qty, WT, Vol for loaded,
                ' damaged and missing amounts in turn. WT comes before Vol here, although the
                ' locals are read as Qty, Vol, WT.
                If oTrkStock.MakeStkInTransItem(strLocDestNo, lMySiteType, lTrkTransItemID, dTransItemQty, dTransItemWT, dTransItemVol, dTransItemBadQty, dTransItemBadWT, dTransItemBadVol,
                                                dTransItemSmallQty, dTransItemSmallWT, dTransItemSmallVol) = False Then
                    m_strErrorMsg = "Save Data Failed! " & oTrkStock.ErrorMessage
                    Exit Sub
                Else
                    ' The accident record is attempted only after the row's stock entry succeeds.
                    ' Each success overwrites the message with the success text.
                    MakeTrkAccident(lMyTrkCarBillID, i)
                    m_strErrorMsg = "Save Successfully"
                    lok = 1
                End If
            Next

            '当是到达目的地时，修改订单状态值
            MakeStatusCarBill(lMyTrkCarBillID)

        End If
    End Sub
    ''' <summary>
    ''' Sets CarBillStatus to 80 with a direct update, and only if that update succeeds does it
    ''' write the order-node, trace and order-bill changes. The bill-level node passes -1 as the
    ''' order ID, while the per-order nodes pass -1 as the car bill ID.
    ''' </summary>
    Private Sub MakeStatusCarBill(ByRef lMyTrkCarBillID As Integer)
        Dim oTrkStatus As TrkCarBill_Status = New TrkCarBill_Status()
        oTrkStatus.SetService(G_objService)

        Dim strSql As String = ""
        Dim dt As DataTable = Nothing
        '先修改运输单的状态为到站
        strSql = "Update TrkCarBill Set CarBillStatus=" & 80 & "  Where TrkCarBillID=" & lMyTrkCarBillID
        If G_objService.DB_ExecUpdateSQL(strSql, False) Then
            Dim oOrderNode As SvcOrderNode
            oOrderNode = New SvcOrderNode()
            oOrderNode.SetService(G_objService)
            oOrderNode.MakeEachSave(-1, lMyTrkCarBillID, 6, dtOrderNode9Date.Value, "")  '改变单据状态

            Dim oTrace As TrkTrace = New TrkTrace()
            oTrace.SetService(G_objService)
            oTrace.ClearData(False)
            ' The trace text and dates use the server clock at save time, not the arrival date the
            ' user entered.
            oTrace.TraceAddress = "干线到站 " & Now().ToString("yyyy-MM-dd HH:mm:ss")
            oTrace.TrkCarBillID = lMyTrkCarBillID
            oTrace.MakingDate = Now()
            oTrace.ShowDate = Now()
            oTrace.CurrCBLStatus = 2
            oTrace.MakingPersonNo = G_objService.LG_GetParaStr(101)
            oTrace.SaveToDB()


            strSql = ""
            strSql = "Select OrderBillID From TrkTransBill where TrkCarBillID=" & lMyTrkCarBillID
            dt = G_objService.DB_ExecSelectSQLTable(strSql, False)
            ' One row per transport bill, so an order bill linked through several transport bills
            ' gets its status and node written once for each.
            If dt.Rows.Count > 0 Then
                Dim i As Integer = 0
                For i = 0 To dt.Rows.Count - 1
                    oTrkStatus.SubMakeOrderBillStatus(dt.Rows(i)("OrderBillID"), 80)  '改变货物单状态
                    oOrderNode.MakeEachSave(dt.Rows(i)("OrderBillID"), -1, 6, dtOrderNode9Date.Value, "")  '改变单据状态
                Next
            End If

            ' Only site type 11 sends the push, with the entered arrival date formatted as
            ' yyyy-MM-dd HH:mm:ss.
            If lMySiteType = 11 Then
                oTrkStatus.PushCarBillnotification(lMyTrkCarBillID, 3, dtOrderNode9Date.Value.ToString("yyyy-MM-dd HH:mm:ss"))
            End If

        End If

    End Sub
    ''' <summary>
    ''' Builds an accident record for grid row i from its cargo item, and does nothing if that cargo
    ''' item fails to load. The description starts with "运输", then "破损" and/or "少件" are appended,
    ''' then "登记". With 2 damaged and 0 missing it reads "运输破损登记", and the analysis lists the
    ''' damaged count, weight and volume.
    ''' </summary>
    Private Sub MakeTrkAccident(ByVal lMyTrkCarBillID As Integer, ByVal i As Integer)
        Dim oTrkCargoItem As New Fennoza.AWTruckMain.TrkCargoItem
        oTrkCargoItem.SetService(G_objService)
        Dim oTrkAccident As Fennoza.AWTruckMain.TrkAccident = New Fennoza.AWTruckMain.TrkAccident()
        oTrkAccident.SetService(G_objService)
        If oTrkCargoItem.LoadFromDB(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TrkCargoItemID"))) = True Then
            oTrkAccident.ClearData(False)

            oTrkAccident.TrkCarBillID = lMyTrkCarBillID
            oTrkAccident.OrderBillID = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("OrderBillID"))
            oTrkAccident.AcdEventNo = 2
            oTrkAccident.MakingDate = Now()
            oTrkAccident.MakingPersonNo = G_objService.LG_GetParaStr(101)

            oTrkAccident.AcdDescription = "运输"

            oTrkAccident.AcdAnalysis = "货物 (" & oTrkCargoItem.TrkCargoName & ") 运输破损 "
            ' The two optional identifiers are appended to the analysis only when non-empty, each
            ' in parentheses after its label.
            If oTrkCargoItem.UnNo.Length > 0 Then
                oTrkAccident.AcdAnalysis = oTrkAccident.AcdAnalysis & "厂商 (" & oTrkCargoItem.UnNo & ") "
            End If
            If oTrkCargoItem.CargoItemCodeNo.Length > 0 Then
                oTrkAccident.AcdAnalysis = oTrkAccident.AcdAnalysis & "车皮号 (" & oTrkCargoItem.CargoItemCodeNo & ") "
            End If


            If CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemBadQty")) > 0 Then
                oTrkAccident.AcdDescription = oTrkAccident.AcdDescription & "破损"

                oTrkAccident.AcdAnalysis = oTrkAccident.AcdAnalysis & " 破损件数：" & CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemBadQty")) & ""
                oTrkAccident.AcdAnalysis = oTrkAccident.AcdAnalysis & " 破损重量：" & CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemBadWT")) & ""
                oTrkAccident.AcdAnalysis = oTrkAccident.AcdAnalysis & " 破损体积：" & CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemBadVol")) & ""
            End If

            If CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemSmallQty")) > 0 Then
                oTrkAccident.AcdDescription = oTrkAccident.AcdDescription & "少件"

                oTrkAccident.AcdAnalysis = oTrkAccident.AcdAnalysis & " 少件数量：" & CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemSmallQty")) & ""
                oTrkAccident.AcdAnalysis = oTrkAccident.AcdAnalysis & " 少件重量：" & CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemSmallWT")) & ""
                oTrkAccident.AcdAnalysis = oTrkAccident.AcdAnalysis & " 少件体积：" & CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemSmallVol")) & ""
            End If

            oTrkAccident.AcdDescription = oTrkAccident.AcdDescription & "登记"

            ' The save is decided by quantities alone. A row with damaged or missing weight or
            ' volume but zero quantities builds the record and then discards it without saving.
            If CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemBadQty")) <= 0 And
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("TransItemSmallQty")) <= 0 Then Exit Sub

            oTrkAccident.SaveToDB()

        End If

    End Sub


End Class
