Imports System.Web.UI
Imports Fennoza.AWTruckMain

''' <summary>
''' Records railway-station arrival for a batch of stock items posted back from the page. On save,
''' the handler reads parallel comma-separated lists from the request, where position i in every
''' list belongs to the same stock item. It loads each item, passes its figures and the chosen date
''' to MakeUpCargoItem, and on success stamps the cargo item's RailWayStationDate. The outcome text
''' goes into m_strErrorMsg.
''' </summary>
Public Class TMSWagonArrive
    Inherits WelraVio.SysPageBase
    Private oOBLNode As SvcOrderNode = New SvcOrderNode
    Private oTrkCarBill As TrkCarBill = New TrkCarBill()

    Public lok As Integer = 0
    Private lMyNodeType As Integer = 0
    Public strMyTitle As String = ""

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The date defaults to now only on the first request, so a postback keeps the date the
        ' user picked.
        If Not Page.IsPostBack Then
            dtOrderNode3Date.Value = Now()

        End If
        ' Caption and tooltip are fetched again on every request, postbacks included.
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
    End Sub

    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        Dim strWHLoadIds As String
        Dim strBadIn As String
        Dim strItemWTs As String
        Dim strItemVols As String
        Dim strItemSmallQtys As String
        Dim strItemBadInQtys As String
        Dim strItemBadInQWT As String
        Dim strItemBadInVol As String
        Dim aryStrWHLoadIds() As String = Nothing
        Dim arystrBadIn() As String = Nothing
        Dim aryStrItemWTs() As String = Nothing
        Dim aryStrItemVols() As String = Nothing
        Dim arystrItemSmallQty() As String = Nothing
        Dim aryStrItemBadInQty() As String = Nothing
        Dim aryStrItemBadInQWT() As String = Nothing
        Dim aryStrItemBadInVol() As String = Nothing
        Dim i As Integer
        Dim oTrkStockItem As TrkStockItem
        Dim blnFailed As Boolean = False

        strWHLoadIds = G_objService.SB_MyTrim(Request("lkey"))

        strBadIn = G_objService.SB_MyTrim(Request("ItemStkQty"))
        strItemWTs = G_objService.SB_MyTrim(Request("ItemStkWT"))
        strItemVols = G_objService.SB_MyTrim(Request("ItemStkVol"))
        strItemSmallQtys = G_objService.SB_MyTrim(Request("StockItemSmallQty"))
        strItemBadInQtys = G_objService.SB_MyTrim(Request("StockItemBadInQty"))
        strItemBadInQWT = G_objService.SB_MyTrim(Request("StockItemBadInQWT"))
        strItemBadInVol = G_objService.SB_MyTrim(Request("StockItemBadInVol"))
        aryStrWHLoadIds = Split(strWHLoadIds, ",")
        arystrBadIn = Split(strBadIn, ",")
        aryStrItemWTs = Split(strItemWTs, ",")
        aryStrItemVols = Split(strItemVols, ",")
        arystrItemSmallQty = Split(strItemSmallQtys, ",")
        aryStrItemBadInQty = Split(strItemBadInQtys, ",")
        aryStrItemBadInQWT = Split(strItemBadInQWT, ",")
        aryStrItemBadInVol = Split(strItemBadInVol, ",")
        ' The upper bound skips the last split element, which suits lists ending in a comma. For
        ' example "5,8," splits to {"5","8",""} and the loop runs for i = 0 and 1. Every other
        ' list needs at least as many entries, or indexing throws.
        For i = 0 To aryStrWHLoadIds.Length - 2
            ' IIf evaluates both arms, so SB_MyVal runs even on an empty entry. An empty entry
            ' yields 0.
            Dim strWHStockItemId As Integer = CInt(IIf(aryStrWHLoadIds(i) = "", 0, G_objService.SB_MyVal(aryStrWHLoadIds(i))))
            Dim ldblItemWT As Decimal = CDec(IIf(aryStrItemWTs(i) = "", 0, G_objService.SB_MyVal(aryStrItemWTs(i))))
            Dim ldblItemVol As Decimal = CDec(IIf(aryStrItemVols(i) = "", 0, G_objService.SB_MyVal(aryStrItemVols(i))))
            ' MakeUpCargoItem receives these by position. Here StockItemSmallQty fills
            ' ldblItemBadInVol, StockItemBadInQty fills ldblItemBadInWT, StockItemBadInQWT fills
            ' ldblItemSmallQty, StockItemBadInVol fills ldblItemStkQty, and ItemStkQty fills
            ' ldblItemStkVol.
            Dim ldblItemBadInVol As Decimal = CDec(IIf(arystrItemSmallQty(i) = "", 0, G_objService.SB_MyVal(arystrItemSmallQty(i))))
            Dim ldblItemBadInWT As Decimal = CDec(IIf(aryStrItemBadInQty(i) = "", 0, G_objService.SB_MyVal(aryStrItemBadInQty(i))))
            Dim ldblItemSmallQty As Decimal = CDec(IIf(aryStrItemBadInQWT(i) = "", 0, G_objService.SB_MyVal(aryStrItemBadInQWT(i))))
            Dim ldblItemStkQty As Decimal = CDec(IIf(aryStrItemBadInVol(i) = "", 0, G_objService.SB_MyVal(aryStrItemBadInVol(i))))
            Dim ldblItemStkVol As Decimal = CDec(IIf(arystrBadIn(i) = "", 0, G_objService.SB_MyVal(arystrBadIn(i))))

            ' The message is set here and the entry is skipped without loading this id.
            If Not (strWHStockItemId > 0) Then
                m_strErrorMsg = "ID获取失败。"
                blnFailed = True
                Continue For
            End If


            oTrkStockItem = New TrkStockItem()
            oTrkStockItem.SetService(G_objService)

            If oTrkStockItem.LoadFromDB(strWHStockItemId) Then
                If oTrkStockItem.MakeUpCargoItem(strWHStockItemId, ldblItemStkVol, ldblItemWT, ldblItemVol, ldblItemBadInVol, ldblItemBadInWT, ldblItemSmallQty, ldblItemStkQty, dtOrderNode3Date.Value) = True Then
                    ' Single quotes in the date text are doubled before it is embedded in the SQL
                    ' literal.
                    G_objService.DB_ExecUpdateSQL("Update TrkCargoItem Set RailWayStationDate='" & Replace(CStr(dtOrderNode3Date.Value), "'", "''") & "' Where TrkCargoItemID=" & CStr(oTrkStockItem.TrkCargoItemID), False)
                    If Not blnFailed Then
                        m_strErrorMsg = "操作成功！"
                    End If
                    ' A success does not replace the message of an earlier failed item.
                    Continue For
                Else
                    m_strErrorMsg = oTrkStockItem.ErrorMessage
                    blnFailed = True
                End If
            Else
                m_strErrorMsg = "ID加载数据失败。"
                blnFailed = True
            End If
        Next
        ' lok becomes 1 whenever the handler reaches here, whatever the per-item results.
        lok = 1
    End Sub
End Class
