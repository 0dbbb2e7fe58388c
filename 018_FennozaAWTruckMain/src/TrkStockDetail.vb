' Extends the base stock detail record so that saving or deleting a detail row also recalculates
' the totals built from it. SaveToDB checks the required keys and quantity on new rows and saves
' through the base class. It then asks TrkTransItem and TrkStockItem to recompute their totals.
' Delete reads the row's parent keys before removing it, so the same recalculations can run
' afterwards. Each recalculation uses a fresh helper object bound to the shared G_objService.
Imports Fennoza.CalvoBex.SysConst
Imports ADODB
Imports System.Timers


Public Class TrkStockDetail
    Inherits AWTruckBase.TrkStockDetail
    Public Function SaveToDB() As Boolean
        Dim oTrkTransItem As TrkTransItem
        Dim oTrkStockItem As TrkStockItem
        ' The key and quantity checks apply only in the add state; edits of existing rows go
        ' straight to the base save.
        If ObjStatus = SysObjStatusConstants.objStatusAddOK Then
            If TrkCargoItemID < 1 Then
                ErrorMessage = "TrkCargoItemID不能为空!"
                Return False
            End If
            If TrkStockItemID < 1 Then
                ErrorMessage = "TrkStockItemID不能为空!"
                Return False
            End If
            If TrkStockID < 1 Then
                ErrorMessage = "TrkStockID不能为空!"
                Return False
            End If
            ' Only exactly zero is refused, so a negative quantity passes this check.
            If StockDtlQty = 0.0 Then
                ErrorMessage = "入库明细数量不能为空!"
                Return False
            End If
        End If
        ' Totals are recomputed only after the base save succeeds, so the sums include the row
        ' just written.
        If MyBase.SaveToDB() Then
            If TrkTransItemID >= 1 Then
                oTrkTransItem = New TrkTransItem
                oTrkTransItem.SetService(G_objService)
                oTrkTransItem.MakeTotal(TrkTransItemID)
            End If

            If TrkStockItemID >= 1 Then
                oTrkStockItem = New TrkStockItem
                oTrkStockItem.SetService(G_objService)
                oTrkStockItem.MakeTotal(TrkStockItemID)
            End If

            If TrkTransItemID >= 1 Then
                oTrkTransItem = New TrkTransItem
                oTrkTransItem.SetService(G_objService)
                oTrkTransItem.MakeTotal(TrkTransItemID)
            End If

            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' If loading or deleting fails, no Return runs and the function yields Boolean's default,
    ''' False.
    ''' </summary>
    Public Function Delete(ByVal lMyTrkStockDetailID As Integer) As Boolean
        Dim oTrkTransItem As TrkTransItem
        Dim oTrkStockItem As TrkStockItem
        Dim lMyTrkTransItemID As Integer
        Dim lMyTrkCargoItemID As Integer
        Dim lMyTrkStockItemID As Integer
        Dim lMyTrkStockID As Integer
        If LoadFromDB(lMyTrkStockDetailID) Then
            ' The parent keys are copied before the base delete so the totals can still be
            ' recalculated, now without this row.
            lMyTrkTransItemID = TrkTransItemID
            lMyTrkCargoItemID = TrkCargoItemID
            lMyTrkStockItemID = TrkStockItemID
            lMyTrkStockID = TrkStockID
            If MyBase.Delete(lMyTrkStockDetailID) Then
                If lMyTrkTransItemID >= 1 Then
                    oTrkTransItem = New TrkTransItem
                    oTrkTransItem.SetService(G_objService)
                    oTrkTransItem.MakeTotal(lMyTrkTransItemID)
                End If

                If lMyTrkStockItemID >= 1 Then
                    oTrkStockItem = New TrkStockItem
                    oTrkStockItem.SetService(G_objService)
                    oTrkStockItem.MakeTotal(lMyTrkStockItemID)
                End If

                Return True
            End If
        End If

    End Function
End Class
