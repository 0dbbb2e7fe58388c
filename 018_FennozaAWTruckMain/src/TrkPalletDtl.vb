' Keeps a pallet's stored totals current when its detail rows change. Both a successful save and a
' MakeTotal call with a detail ID lead to TrkPallet.MakeTotal for the owning pallet.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports System
Public Class TrkPalletDtl
    Inherits Fennoza.AWTruckBase.TrkPalletDtl
#Region "Public method and function"

    Public Overloads Function SaveToDB() As Boolean
        If MyBase.SaveToDB() Then
            ' Totals are refreshed only after the base save succeeds and only when the detail
            ' belongs to a pallet.
            If MyBase.TrkPalletID >= 1 Then
                Dim objTrkPallet As New TrkPallet
                objTrkPallet.SetService(G_objService)
                objTrkPallet.MakeTotal(MyBase.TrkPalletID)
            End If
            Return True
        Else
            Return False
        End If
    End Function

    Public Sub MakeTotal(ByVal lMyTrkPalltDtlID As Integer)
        If lMyTrkPalltDtlID < 1 Then
            Exit Sub
        End If
        ' Loads the given detail into this object, replacing its current fields, so that its
        ' pallet ID can be read.
        If MyBase.LoadFromDB(lMyTrkPalltDtlID) = True Then
            If MyBase.TrkPalletID > 0 Then
                Dim objTrkPallet As New TrkPallet
                objTrkPallet.SetService(G_objService)
                objTrkPallet.MakeTotal(MyBase.TrkPalletID)
            End If
        End If
    End Sub
#End Region

#Region "Local Method and function"

#End Region
End Class
