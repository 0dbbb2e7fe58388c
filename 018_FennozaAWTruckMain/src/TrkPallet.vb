' Builds pallets from cargo items and keeps each pallet's summary columns in step with its detail
' rows. MakePallet checks the requested quantity against what the cargo item still has not put on
' pallets. It creates a pallet when none is given, then adds a TrkPalletDtl row for that item or
' merges into the existing one. Saving a detail row leads back to MakeTotal here, which recomputes
' the pallet's piece total and its cargo number and name lists from the database.
' SubTrkGetQtyPalletDtl supplies the palleted sums that the quantity check relies on.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports System
Imports System.Math
Imports ADODB
Imports CalvoBex

Public Class TrkPallet
    Inherits Fennoza.AWTruckBase.TrkPallet
#Region "Public method and function"

    ''' <summary>
    ''' A blank pallet with no flow code gets one from the service's pallet flow sequence before the
    ''' base save. A pallet that already has a code, or one that is not blank, keeps its value. The
    ''' result is the base save's result.
    ''' </summary>
    Public Overloads Function SaveToDB() As Boolean
        If Me.ObjStatus = SysConst.SysObjStatusConstants.C_OBJ_BLANK AndAlso Me.PalletFlowCode.Length = 0 Then
            Me.PalletFlowCode = G_objService.FL_GenerateFlowNo(SysFlow.CargoFlowTypeConstants.C_CARGO_FLOW_PALLET, "")
        End If

        If MyBase.SaveToDB() Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' A negative lMyTrkPalletID creates a new pallet from the cargo item's order, cargo number and
    ''' name; any other ID adds the quantity to that pallet. Every rejection returns False with
    ''' ErrorMessage set.
    ''' </summary>
    Public Function MakePallet(ByVal lMyTrkPalletID As Integer, ByVal lMyTrkCargoItemID As Integer, ByVal strPltBarCode As String, _
                               ByVal lQty As Decimal, ByVal strLocationNo As String) As Boolean
        ' Zero and negative quantities are rejected before any database work.
        If lQty <= 0 Then
            Me.ErrorMessage = "件数不能为0!"
            Return (False)
        End If
        Dim lPalletQty As Decimal

        Dim objTrkCargoItem As New TrkCargoItem
        objTrkCargoItem.SetService(G_objService)
        If objTrkCargoItem.LoadFromDB(lMyTrkCargoItemID) = False Then
            Me.ErrorMessage = "货物InItemID=" & lMyTrkCargoItemID & "未找到!"
            Return (False)
        End If
        ' Sums the quantity already placed on pallets for this cargo item across all pallets, so
        ' the check covers every pallet, not only this one.
        lPalletQty = SubTrkGetQtyPalletDtl(G_objService, " And TrkCargoItemID=" & lMyTrkCargoItemID.ToString)
        ' Example: 100 pieces with 70 already palleted leave 30, so a request for 40 fails and a
        ' request for 30 passes.
        If objTrkCargoItem.CargoItemQty - lPalletQty < lQty Then
            Me.ErrorMessage = "装托件数不能大于此货物未装托件数!(InQty=" & objTrkCargoItem.CargoItemQty & " PalletQty=" & lPalletQty & " Qty=" & lQty & ")"
            Return (False)
        End If

        Dim objTrkPallet As New TrkPallet
        objTrkPallet.SetService(G_objService)
        Dim objTrkPalletDtl As New TrkPalletDtl
        objTrkPalletDtl.SetService(G_objService)

        ' The new pallet is saved through the overridden SaveToDB, which can assign its flow code.
        ' Its new ID is taken only if that save succeeds.
        If lMyTrkPalletID < 0 Then
            objTrkPallet.ClearData(False)
            objTrkPallet.OrderBillID = objTrkCargoItem.OrderBillID
            objTrkPallet.PalletCargoNos = objTrkCargoItem.TrkCargoNo
            objTrkPallet.PalletCargoNames = objTrkCargoItem.TrkCargoName
            objTrkPallet.PalletBarCode = strPltBarCode
            objTrkPallet.LocationNo = strLocationNo
            objTrkPallet.MakingDate = Now
            objTrkPallet.MakingPersonNo = G_objService.LG_GetParaStr(SysConst.SysParaTypeConstants.C_LOGIN_PERSON_NO)
            If objTrkPallet.SaveToDB Then
                lMyTrkPalletID = objTrkPallet.TrkPalletID
            End If
        End If

        ' A value that is still negative here means the new pallet could not be saved.
        If lMyTrkPalletID < 0 Then
            Me.ErrorMessage = "生成托盘错误!"
            Return (False)
        End If

        Dim strSQL As String
        Dim objRecordset As Recordset
        ' Only one detail row is kept per pallet and cargo item: a matching row is increased
        ' rather than duplicated.
        strSQL = "Select TrkPalletDtlID From TrkPalletDtl Where TrkPalletID=" & lMyTrkPalletID & " And TrkCargoItemID=" & lMyTrkCargoItemID
        objRecordset = G_objService.DB_ExecSelectSQL(strSQL, False)

        If objRecordset.EOF Then
            objTrkPalletDtl.ClearData(False)
            objTrkPalletDtl.TrkCargoItemID = objTrkCargoItem.TrkCargoItemID
            objTrkPalletDtl.TrkPalletID = lMyTrkPalletID
            objTrkPalletDtl.PalletDtlQty = lQty
            objTrkPalletDtl.MakingDate = Now
            objTrkPalletDtl.MakingPersonNo = G_objService.LG_GetParaStr(SysConst.SysParaTypeConstants.C_LOGIN_PERSON_NO)
            ' The package count is prorated from the piece count and rounded up: 10 packages over
            ' 100 pieces with 25 placed gives 2.5, stored as 3. A zero piece count leaves the
            ' package count unset and avoids division by zero.
            If objTrkCargoItem.CargoItemQty > 0 Then
                objTrkPalletDtl.PalletDtlPkgQty = Ceiling(objTrkCargoItem.CargoItemPkgQty * (lQty / objTrkCargoItem.CargoItemQty))
            End If
            ' Saving the detail also refreshes the pallet's totals through TrkPalletDtl.SaveToDB.
            If objTrkPalletDtl.SaveToDB = False Then
                Me.ErrorMessage = objTrkPalletDtl.ErrorMessage
                Return (False)
            End If
        Else
            If objTrkPalletDtl.LoadFromDB(CInt(objRecordset.Fields("TrkPalletDtlID").Value)) Then
                objTrkPalletDtl.PalletDtlQty = objTrkPalletDtl.PalletDtlQty + lQty
                If objTrkCargoItem.CargoItemQty > 0 Then
                    ' The package count is recomputed from the running total, not added to, so
                    ' rounding happens once: 25 and then another 25 pieces give 5 packages, not 3
                    ' plus 3.
                    objTrkPalletDtl.PalletDtlPkgQty = Ceiling(objTrkCargoItem.CargoItemPkgQty * (objTrkPalletDtl.PalletDtlQty / objTrkCargoItem.CargoItemQty))
                End If
                If objTrkPalletDtl.SaveToDB = False Then
                    Me.ErrorMessage = objTrkPalletDtl.ErrorMessage
                    Return (False)
                End If
            End If
        End If

        Return (True)
    End Function

    ''' <summary>
    ''' Recomputes the stored summary of the pallet with the given ID and does nothing if that
    ''' pallet cannot be loaded. The fields of this object are left unchanged.
    ''' </summary>
    Public Sub MakeTotal(ByVal lMyTrkPalletID As Integer)
        Dim objTrkPallet As New TrkPallet
        objTrkPallet.SetService(G_objService)
        If objTrkPallet.LoadFromDB(lMyTrkPalletID) = False Then
            Exit Sub
        End If

        Dim strSQL As String

        ' A pallet with no detail rows gets a NULL total from the subquery.
        strSQL = "Update TrkPallet Set PalletPcsQty=(Select SUM(ISNULL(PalletDtlQty,0)) From TrkPalletDtl Where TrkPalletDtl.TrkPalletID=TrkPallet.TrkPalletID)"
        strSQL = strSQL & " Where TrkPallet.TrkPalletID=" & lMyTrkPalletID
        G_objService.DB_ExecUpdateSQL(strSQL, False)

        Dim objRecordset As Recordset
        Dim strPalletCargoNames As String
        Dim strPalletCargoNos As String
        strPalletCargoNames = ""
        strPalletCargoNos = ""
        ' The *= outer join keeps cargo items that have no matching material record, and DISTINCT
        ' drops repeated number and name pairs.
        strSQL = "Select DISTINCT TrkCargoItem.TrkCargoNo,MaterialNameC From TrkPalletDtl,TrkCargoItem,MTMaterial Where TrkPalletDtl.TrkCargoItemID=TrkCargoItem.TrkCargoItemID And TrkCargoItem.TrkCargoNo*=MTMaterial.MaterialNo And TrkPalletDtl.TrkPalletID=" & lMyTrkPalletID
        objRecordset = G_objService.DB_ExecSelectSQL(strSQL, False)
        Do While objRecordset.EOF = False
            ' Each entry is preceded by two spaces, so both lists begin with spaces.
            strPalletCargoNos = strPalletCargoNos & "  " & G_objService.SB_MyTrim(objRecordset.Fields("TrkCargoNo").Value)
            strPalletCargoNames = strPalletCargoNames & "  " & G_objService.SB_MyTrim(objRecordset.Fields("MaterialNameC").Value)
            objRecordset.MoveNext()
        Loop
        ' Truncation keeps the lists within 128 and 512 characters. SB_FormatSQLString then
        ' processes them before they are quoted into the update.
        strPalletCargoNos = Left(strPalletCargoNos, 128)
        strPalletCargoNames = Left(strPalletCargoNames, 512)
        strSQL = "Update TrkPallet Set PalletCargoNos='" & G_objService.SB_FormatSQLString(strPalletCargoNos) & "',PalletCargoNames='" & G_objService.SB_FormatSQLString(strPalletCargoNames) & "' Where TrkPalletID=" & lMyTrkPalletID
        G_objService.DB_ExecUpdateSQL(strSQL, False)

    End Sub


    ''' <summary>
    ''' strAttSQL is a condition fragment such as " And TrkCargoItemID=5", which SB_AddSQLString
    ''' combines with the sum query. The service passed in runs the query.
    ''' </summary>
    Public Function SubTrkGetQtyPalletDtl(ByVal G_objService As SysServer, ByVal strAttSQL As String) As Decimal
        Dim objRecordset As ADODB.Recordset

        objRecordset = G_objService.DB_ExecSelectSQL(G_objService.SB_AddSQLString("Select Sum(PalletDtlQty) from TrkPalletDtl", strAttSQL), False)
        ' A SUM without GROUP BY returns one row even when no rows match, so its value always
        ' passes through SB_MyVal.
        If objRecordset.EOF = False Then
            SubTrkGetQtyPalletDtl = G_objService.SB_MyVal(objRecordset.Fields(0).Value)
        Else
            SubTrkGetQtyPalletDtl = 0
        End If
    End Function
#End Region

#Region "Local Method and function"

#End Region
End Class
