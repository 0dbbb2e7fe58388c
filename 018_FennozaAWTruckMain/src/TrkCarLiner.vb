' Moves a stop up or down within a truck bill by swapping LinerSiteIdx with a neighbouring row of
' the same TrkCarBillID. Both swaps reuse Me: the moving row is loaded and saved first, then the
' neighbour is loaded into Me and saved, so after success Me holds the neighbour.
Imports Fennoza.CalvoBex.SysConst
Imports Fennoza.AWTruckBase
Public Class TrkCarLiner
    Inherits Fennoza.AWTruckBase.TrkCarLiner



    Public Function MakeUp(ByVal lMyTrkCarLinerID As Integer) As Boolean

        If Me.LoadFromDB(lMyTrkCarLinerID) = True Then
            ' Index 1 is the top stop, so it cannot move up; the neighbour must sit at exactly
            ' index-1, e.g. moving stop 3 looks for stop 2.
            If Me.LinerSiteIdx <= 1 Then
                Me.ErrorMessage = "不可上移!"
                Return False
            End If

            Dim lRs As ADODB.Recordset

            lRs = G_objService.DB_ExecSelectSQL("Select TrkCarLinerID From TrkCarLiner Where TrkCarBillID=" & CStr(Me.TrkCarBillID) & " And LinerSiteIdx=" & CStr(Me.LinerSiteIdx - 1), False)
            If lRs.EOF = True Then
                Me.ErrorMessage = "未找到上一个站点!"
                Return False
            End If

            Me.LinerSiteIdx = Me.LinerSiteIdx - 1
            ' Saved before the reload because LoadFromDB overwrites Me's fields with the
            ' neighbour's.
            Call Me.SaveToDB()

            If Me.LoadFromDB(lRs.Fields("TrkCarLinerID").value) = True Then
                Me.LinerSiteIdx = Me.LinerSiteIdx + 1
                Call Me.SaveToDB()

                Return True
            End If

        End If

        ' Reaching the end without a Return yields Boolean's default, False.
        Me.ErrorMessage = "操作数据错误!"


    End Function

    Public Function MakeDown(ByVal lMyLinerSiteID As Integer) As Boolean

        If Me.LoadFromDB(lMyLinerSiteID) = True Then

            Dim lRs As ADODB.Recordset
            Dim lOldIdx As Integer = Me.LinerSiteIdx

            ' Takes the nearest higher index, not index+1: with stops at 2 and 5, moving the one
            ' at 2 gives it 5 and the other row 2.
            lRs = G_objService.DB_ExecSelectSQL("Select TrkCarLinerID, LinerSiteIdx From TrkCarLiner Where TrkCarBillID=" & CStr(Me.TrkCarBillID) & " And LinerSiteIdx>" & CStr(Me.LinerSiteIdx) & " Order By LinerSiteIdx", False)
            If lRs.EOF = True Then
                Me.ErrorMessage = "不可下移!"
                Return False
            End If

            Me.LinerSiteIdx = CInt(lRs.Fields("LinerSiteIdx").value)
            Call Me.SaveToDB()

            If Me.LoadFromDB(lRs.Fields("TrkCarLinerID").value) = True Then
                Me.LinerSiteIdx = lOldIdx
                Call Me.SaveToDB()

                Return True
            End If

        End If

        Me.ErrorMessage = "操作数据错误!"

    End Function

    Private Function SubMakeNextIdx(ByVal strMyLinerNo As String) As Integer

        Dim lMyIdx As Integer

        ' Single quotes in the liner number are doubled for the SQL literal, and a result below 1
        ' becomes 1.
        lMyIdx = G_objService.SB_MyVal(G_objService.SB_GetNextIndex("TsLinerSite", "LinerSiteIdx", " And (TsLinerSite.LinerNo='" & Replace(strMyLinerNo, "'", "''") & "')", "1"))
        If lMyIdx < 1 Then
            lMyIdx = 1
        End If

        Return lMyIdx

    End Function

End Class
