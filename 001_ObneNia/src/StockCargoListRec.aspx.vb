Option Explicit On
Option Strict On
Imports CalvoBex
Imports AlleVel

Imports Fennoza
Imports Fennoza.AWTruckMain
Partial Class TMSStockItemSmallRec
    Inherits WelraVio.SysPageBase

    Public oTrkCargoItem As New TrkCargoItem
    Public oOBL As New TrkOrderBill

    ''' <summary>
    ''' Its TrkStockID picks the TrkStock row whose StockSiteNo the save button rewrites.
    ''' </summary>
    Dim oTrkStockItem As New TrkStockItem
    Dim lMyTrkStockItemID As Integer = 0
    Dim lMyTrkStockID As Integer = 0

    ''' <summary>
    ''' Wires Page_Load to the Load event in the constructor instead of with a Handles clause.
    ''' </summary>
    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    ''' <summary>
    ''' Takes the stock item (MainKey) that the save updates and loads it, so the save finds its TrkStock
    ''' row by TrkStockID.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oTrkStockItem.SetService(G_objService)
        oTrkCargoItem.SetService(G_objService)
        lMyTrkStockItemID = m_lKeyID
        If lMyTrkStockItemID > 0 Then
            If oTrkStockItem.LoadFromDB(lMyTrkStockItemID) Then
                lMyTrkStockID = oTrkStockItem.TrkStockID
            Else
                m_strErrorMsg = "Load Data Error!" & oTrkStockItem.ErrorMessage
            End If
        End If
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
        Call PrvCheck()
    End Sub

    ''' <summary>
    ''' Does nothing unless lMyTrkStockItemID is positive. Only the first TrkStockDetail row found
    ''' for that stock item is updated, and nothing is saved if no row exists or LoadFromDB returns
    ''' False.
    ''' </summary>
    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        If lMyTrkStockItemID > 0 Then
            Dim strTmp As String = ""
            Dim oResult As DataTable = Nothing

            strTmp = "Select TrkStockDetail.TrkStockDetailID from TrkStockDetail Where TrkStockItemID=" & lMyTrkStockItemID
            oResult = G_objService.DB_ExecSelectSQLTable(strTmp, False)
            If oResult.Rows.Count > 0 Then
                Dim oTrkStockDtl As New TrkStockDetail
                oTrkStockDtl.SetService(G_objService)
                If oTrkStockDtl.LoadFromDB(CInt(G_objService.SB_MyVal(oResult.Rows(0)("TrkStockDetailID")))) Then

                    ' The small-unit quantity, weight and volume are copied from the number
                    ' controls as Decimal before the detail record is saved.
                    oTrkStockDtl.StickDtlSmallQty = CType(nmCargoItemQty.Value, Decimal)
                    oTrkStockDtl.StockDtlSmallWT = CType(nmCargoItemWT.Value, Decimal)
                    oTrkStockDtl.StockDtlSmallVol = CType(nmCargoItemVol.Value, Decimal)
                    ' The site number is written only after the detail save succeeds. Single
                    ' quotes are doubled, so O'Hare becomes O''Hare inside the SQL literal.
                    If oTrkStockDtl.SaveToDB = True Then
                        strTmp = "Update TrkStock Set StockSiteNo='" & Replace(mtStockSiteNo.Value, "'", "''") & "' Where TrkStockID=" & oTrkStockItem.TrkStockID
                        G_objService.DB_ExecUpdateSQL(strTmp, False)
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs the base page's PageChkPrvObject check with 0 and the cargo item object.
    ''' </summary>
    Private Sub PrvCheck()
        PageChkPrvObject(0, oTrkCargoItem)

    End Sub

End Class
