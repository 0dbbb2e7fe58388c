' Extends the house-bill class with operations on a house bill and the master order bill
' (SvcOrderBill) it points to through OrderBillID. These operations recompute a numeric status
' code from flag fields, lock and unlock the bill, attach it to an order bill or create one,
' generate master codes and write log entries. Most instance methods follow one pattern:
' LoadFromDB fills the current object from an ID, fields are changed, then SaveToDB persists them.
' On failure a message goes into strErrorMsg and the method returns False. Status and lock changes
' are recorded through HBillLog, and some steps also run direct SQL updates against SvcAccount or
' SvcOrderBill.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex.SysConst
Imports CalvoBex.SysDBConst
Imports CalvoBex
Imports LanleTec

Partial Public Class SvcHBill
    Inherits LanleTec.SvcHBill

    ''' <summary>
    ''' Works on a freshly created SvcHBill rather than Me, so the caller's own loaded fields are
    ''' left untouched. The status is rebuilt by a chain of independent If tests in which each later
    ''' match overwrites the earlier value, so the last matching rule wins. Example for ImExType=1,
    ''' AirSeaType=1 with IOType=1, ChFlag=1, CustomRelFlag=1, OverFlag=0: the value goes 10, then
    ''' 20, then 40, and the OverFlag test fails, leaving 40. With OverFlag=1 and FinFlag=1 the
    ''' result is 70 whatever the earlier flags are.
    ''' </summary>
    Public Sub ReFashHBLStatus(ByVal G_objService As SysServer, ByVal lHBLID As Integer)
        Dim o_HBill As New SvcHBill
        o_HBill.SetService(G_objService)

        ' A bill that cannot be loaded is skipped silently: nothing is saved, propagated or
        ' logged.
        If o_HBill.LoadFromDB(lHBLID) = False Then Exit Sub
        ' The old status and its label are captured before any rule overwrites StatusHBillType, so
        ' the final log line can describe the transition.
        Dim SourStatus As Integer = o_HBill.StatusHBillType
        Dim strLog As String = GetLog(SourStatus)
        o_HBill.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.F_UPDATE
        ' ImExType 1 takes this branch; any other value falls to the branch the code marks as
        ' import.
        If o_HBill.ImExType = 1 Then
            If o_HBill.AirSeaType = 1 Then
                '海运
                If o_HBill.IOType = 1 Then
                    '内贸出口
                    o_HBill.StatusHBillType = 10
                Else
                    ' Resetting to 0 means the status is derived fresh from the flags on every
                    ' call instead of building on the stored value.
                    o_HBill.StatusHBillType = 0
                End If
                '结舱的动作
                If o_HBill.IOType = 1 And o_HBill.ChFlag = 1 Then
                    o_HBill.StatusHBillType = 20
                End If
                '结关的动作
                If o_HBill.ChFlag = 1 And o_HBill.CustomRelFlag = 1 Then
                    o_HBill.StatusHBillType = 40
                End If
                '出运的动作
                If o_HBill.CustomRelFlag = 1 And o_HBill.OverFlag = 1 Then
                    o_HBill.StatusHBillType = 50
                End If
                '完成动作
                If o_HBill.OverFlag = 1 And o_HBill.FinFlag = 1 Then
                    o_HBill.StatusHBillType = 70
                End If
            Else
                ' In this branch the IOType test comes after the ChFlag test. So IOType=1 with
                ' ChFlag=1 and CustomRelFlag=0 gives 20, then 10, ending at 10 unless the 40 rule
                ' below matches.
                If o_HBill.ChFlag = 1 Then
                    o_HBill.StatusHBillType = 20
                End If

                If o_HBill.IOType = 1 Then
                    o_HBill.StatusHBillType = 10
                End If
                ' If IOType or ChFlag holds a value other than 0 or 1 and no later rule matches,
                ' none of these tests assigns a value and the loaded status is kept.
                If o_HBill.IOType = 0 And o_HBill.ChFlag = 0 Then
                    o_HBill.StatusHBillType = 0
                End If
                '转发
                If o_HBill.CustomRelFlag = 1 And o_HBill.IOType = 1 And o_HBill.ChFlag = 1 Then
                    o_HBill.StatusHBillType = 40
                End If
                '出运
                If o_HBill.CustomRelFlag = 1 And o_HBill.OverFlag = 1 Then
                    o_HBill.StatusHBillType = 50
                End If
                '完成
                If o_HBill.OverFlag = 1 And o_HBill.FinFlag = 1 Then
                    o_HBill.StatusHBillType = 70
                End If
            End If
        Else
            '进口
            If o_HBill.PlanFlag = 1 Then
                '配舱
                o_HBill.StatusHBillType = 30
            Else
                ' The import branch also starts from 0 or 30 on each call, so the stored status
                ' never survives unchanged here.
                o_HBill.StatusHBillType = 0
            End If

            If o_HBill.PlanFlag = 1 And o_HBill.CustomRelFlag = 1 Then
                o_HBill.StatusHBillType = 40
            End If

            ' The 60 rule is tested before the 50 rule. So IOType=1 with CustomRelFlag=1 and
            ' OverFlag=1 ends at 50, not 60: the codes do not rise in the order the rules are
            ' tested.
            If o_HBill.CustomRelFlag = 1 And o_HBill.IOType = 1 Then
                '货物排仓
                o_HBill.StatusHBillType = 60
            End If
            '出仓
            If o_HBill.IOType = 1 And o_HBill.OverFlag = 1 Then
                o_HBill.StatusHBillType = 50
            End If

            If o_HBill.OverFlag = 1 And o_HBill.FinFlag = 1 Then
                o_HBill.StatusHBillType = 70
            End If

        End If

        ' A failed save writes a debug entry and stops before the order-bill updates and the log,
        ' so neither runs for an unsaved status.
        If o_HBill.SaveToDB = False Then
            G_objService.Sys_WriteDebug("Filed", o_HBill.ErrorMessage)
            Exit Sub
        End If

        ' Only a cleared PlanFlag or IOType is pushed to the linked SvcOrderBill row. A value of 1
        ' on the house bill is never copied across here.
        If o_HBill.PlanFlag = 0 And o_HBill.OrderBillID > 0 Then
            G_objService.DB_ExecUpdateSQL("Update SvcOrderBill set PlanFlag=0 Where OrderBillID=" & o_HBill.OrderBillID)
        End If
        If o_HBill.IOType = 0 And o_HBill.OrderBillID > 0 Then
            G_objService.DB_ExecUpdateSQL("Update SvcOrderBill set IOType=0 Where OrderBillID=" & o_HBill.OrderBillID)
        End If
        ' A log entry is written only when the recomputed code differs from the loaded one. Both
        ' ends are turned into labels through GetLog.
        If SourStatus <> o_HBill.StatusHBillType Then
            HBillLog(G_objService, lHBLID, "节点从" & strLog & "转换到" & GetLog(o_HBill.StatusHBillType) & "!")
        End If
    End Sub
    ''' <summary>
    ''' Maps a status code to its display label. Codes not listed, such as 5 or 7, return an empty
    ''' string, which leaves a blank in the transition message. The labels for 1 to 4 and 6 carry a
    ''' leading space.
    ''' </summary>
    Private Function GetLog(ByVal lType As Integer) As String
        Dim strLog As String = ""
        Select Case lType
            Case 0
                strLog = "接单"
            Case 1
                strLog = " 提箱"
            Case 2
                strLog = " 工厂"
            Case 3
                strLog = " 进港"
            Case 4
                strLog = " 结算"
            Case 6
                strLog = " 完成"
            Case 10
                strLog = "抵港"
            Case 20
                strLog = "抽单"
            Case 30
                strLog = "配舱" '简单配舱的时候
            Case 40
                strLog = "放行"
            Case 50
                strLog = "结算"
            Case 60
                strLog = "出运"
            Case 70
                strLog = "完成"
        End Select
        GetLog = strLog
    End Function

    ''' <summary>
    ''' Finds the WMSInItem whose HBillCode equals the job number and repoints its HBillID to the
    ''' given house bill. Single quotes are doubled so the number fits inside the SQL literal. When
    ''' no row matches, LoadFromDB is called with -1, and the result then depends on how that load
    ''' treats -1.
    ''' </summary>
    Public Function ChkInItem(ByVal strJOBNo As String, ByVal lHBillID As Integer) As Boolean
        Dim strSQL As String = "select HBillCode,InItemID from WMSInItem where HBillCode ='" & Replace(strJOBNo, "'", "''") & "'"
        Dim tb As DataTable = G_objService.DB_ExecSelectSQLTable(strSQL)
        Dim lInItemID As Integer = -1
        If tb IsNot Nothing Then
            If tb.Rows.Count > 0 Then
                ' Only the first returned row is used if several items share the same code.
                lInItemID = G_objService.SB_MyVal(tb.Rows(0)("InItemID"))
            End If
        End If

        Dim o_InItem As New WMSInItem
        o_InItem.SetService(G_objService)

        If o_InItem.LoadFromDB(lInItemID) = False Then Return False
        o_InItem.HBillID = lHBillID
        If o_InItem.SaveToDB = False Then Return False

        Return True
    End Function

    ''' <summary>
    ''' Builds a Top 1 query for one caller-named column of MTContact, limited to ValidFlag=1 and
    ''' the given ObjectNo. Each optional filter is appended only when its argument is 0 or more, so
    ''' the default -1 means no filter. Example: lRoleType=2 with the others left at their defaults
    ''' adds only "And RoleType=2". StrClum is also used to read the column back by name, so it must
    ''' match the column name the query returns. An empty string is returned when no row matches.
    ''' </summary>
    Public Shared Function GetLinkInfo(ByVal G_objService As SysServer, ByVal StrClum As String, ByVal strNo As String, Optional ByVal lInnerContactType As Integer = -1, Optional ByVal lRoleType As Integer = -1, Optional ByVal lContactType As Integer = -1) As String
        Dim strLinkInfo As String = ""
        Dim strSQL As String = "Select Top 1 " & StrClum & " From MTContact Where 1=1 and ValidFlag=1 "
        If lInnerContactType >= 0 Then
            strSQL = strSQL & " And InnerContactType=" & lInnerContactType
        End If
        If lRoleType >= 0 Then
            strSQL = strSQL & " And RoleType=" & lRoleType
        End If
        If lContactType >= 0 Then
            strSQL = strSQL & " And ContactType=" & lContactType
        End If
        strSQL = strSQL & " And MTContact.ObjectNo='" & Replace(strNo, "'", "''") & "'"

        Dim tb As DataTable = G_objService.DB_ExecSelectSQLTable(strSQL)
        If tb Is Nothing = False Then
            If tb.Rows.Count > 0 Then
                strLinkInfo = G_objService.SB_MyVal(tb.Rows(0)(StrClum))
            End If
        End If

        Return strLinkInfo
    End Function

    ''' <summary>
    ''' Builds a master code of 8 header characters plus a 6-digit index: a fixed four-letter
    ''' prefix, a two-digit type and a two-digit year from Now. AirSeaType/ImExType 0/1 give "01",
    ''' 0/0 "02", 1/1 "03" and 1/0 "04". lSuppyType=1 overrides all of these with "09". Any other
    ''' combination leaves the type empty, giving a 6-character header.
    ''' </summary>
    Public Shared Function MakeCode(ByVal G_objService As SysServer, ByVal lAirSeaType As Integer, ByVal lImExType As Integer, ByVal lSuppyType As Integer) As String
        Dim strHeader As String = ""
        Dim strYear As String = Format(Now(), "yy")
        Dim strType As String = ""

        If lAirSeaType = 0 And lImExType = 1 Then
            strType = "01"
        End If
        If lAirSeaType = 0 And lImExType = 0 Then
            strType = "02"
        End If
        If lAirSeaType = 1 And lImExType = 1 Then
            strType = "03"
        End If
        If lAirSeaType = 1 And lImExType = 0 Then
            strType = "04"
        End If
        If lSuppyType = 1 Then
            strType = "09"
        End If
        strHeader = "UTCG" + strType + strYear

        ' The next index is sought among SvcHBill MasterCode values that are 14 characters long
        ' and whose first 8 characters equal the header, with "000001" passed as the starting
        ' form.
        Dim strIndex As String = G_objService.SB_GetNextIndex("SvcHBill", "MasterCode", "substring(MasterCode,1,8)='" & strHeader & "'" + "and len(MasterCode)=14", "000001")
        ' A result longer than 6 characters is taken as the whole code; otherwise it is appended
        ' to the header. For example, header plus "000123" gives a 14-character code.
        If strIndex.Length > 6 Then
            strHeader = strIndex
        Else
            strHeader = strHeader + strIndex
        End If
        MakeCode = strHeader
    End Function

    ''' <summary>
    ''' Returns 1 when any of the quantity, weight, volume or fee weight passed in differs from the
    ''' totals loaded into SvcCBPartBill, and 0 when all four are equal. For example, cQty=10
    ''' against a stored QuantityCount of 12 gives 1. A failed load also returns 0 but sets
    ''' strErrorMsg, so callers must check that message to tell the two cases apart.
    ''' </summary>
    Public Function ChkPreFlag(ByVal lMyHBillID As Integer, ByVal cQty As Decimal, ByVal cWT As Decimal, ByVal cVol As Decimal, ByVal cFW As Decimal) As Integer
        Dim lResult As Integer = 0
        Dim O_PBillData As New SvcCBPartBill
        O_PBillData.SetService(G_objService)

        If O_PBillData.LoadFromDB(lMyHBillID) = False Then
            strErrorMsg = O_PBillData.ErrorMessage
            Return 0
        End If

        If cQty <> O_PBillData.Obj_SubQty.QuantityCount Then
            lResult = 1
        End If
        If cWT <> O_PBillData.Obj_SubQty.WeightCount Then
            lResult = 1
        End If
        If cVol <> O_PBillData.Obj_SubQty.VolumnCount Then
            lResult = 1
        End If
        If cFW <> O_PBillData.Obj_HBill.PreFeeWeightCount Then
            lResult = 1
        End If

        Return lResult
    End Function


    ''' <summary>
    ''' Writes one log line to every house bill under the given order bill, recording an old value
    ''' and a new one. A nonzero ISHC logs the text for a vessel-name change; zero logs the voyage
    ''' text and also writes each ID and message to the debug log. Returns False when the query
    ''' fails or finds no house bills.
    ''' </summary>
    Public Function FZLOG(ByVal variable As String, ByVal variable1 As String, ByVal OrderBID As Integer, ByVal ISHC As Integer) As Boolean
        Dim rsl As Boolean = False
        Dim sqlstr As String = "select HBillID from SvcHBill WHERE" & vbTab & "SvcHBill.OrderBillID =" & OrderBID
        Dim tbl As DataTable = G_objService.DB_ExecSelectSQLTable(sqlstr)
        If tbl Is Nothing Then Return rsl
        If tbl.Rows.Count <= 0 Then Return rsl

        If ISHC <> 0 Then
            For i As Integer = 0 To tbl.Rows.Count - 1
                HBillLog(G_objService, tbl.Rows(i)("HBillID").ToString, "主单船名从" & variable & " 改为 " & variable1)
            Next
            rsl = True
        Else
            For i As Integer = 0 To tbl.Rows.Count - 1
                G_objService.Sys_WriteDebug("as", tbl.Rows(i)("HBillID").ToString)
                G_objService.Sys_WriteDebug("as", "主单航次(班)从" & variable & " 改为 " & variable1)
                HBillLog(G_objService, tbl.Rows(i)("HBillID").ToString, "主单航次(班)从" & variable & " 改为 " & variable1)
            Next
            rsl = True
        End If
        Return rsl
    End Function

    ''' <summary>
    ''' An lType of 1 locks the bill; any other value unlocks it. Locking requires at least one
    ''' SvcAccount row with CreditDebitType=1, FinFlag equal to 1, and the bill not already locked.
    ''' The fee rows are updated before SaveToDB, so a failed bill save returns False with those
    ''' account rows already changed.
    ''' </summary>
    Public Function LockMBL(ByVal lHBLID As Integer, ByVal lType As Integer) As Boolean
        If LoadFromDB(lHBLID) = False Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If
        If lType = 1 Then
            Dim sql As String = "select AccountID from SvcAccount where SvcAccount.CreditDebitType=1  and HBillID=" & lHBLID
            Dim rs As ADODB.Recordset = G_objService.DB_ExecSelectSQL(sql)
            ' EOF is read before Close because the recordset cannot be queried afterwards; EOF
            ' being true means no matching account row exists.
            Dim bNoFee As Boolean = rs.EOF
            rs.Close()
            If bNoFee Then
                strErrorMsg = "未存在应收费用,无法锁单！"
                Return False
            End If
            If G_objService.SB_MyVal(FinFlag) <> 1 Then
                strErrorMsg = "业务状态需是完成状态！"
                Return False
            End If
            If MBLCloseFlag = 0 Then
                MBLCloseFlag = 1
                MBLCloseDate = Now()
                MBLClosePerNo = G_objService.LG_GetParaStr(101)
                HBillLog(G_objService, lHBLID, "分单锁单！")
            Else
                strErrorMsg = "已经锁单！"
                Return False
            End If
            ' Rows still holding the 1900-01-01 value in LockFeeDate are treated as not yet
            ' locked. Only those rows get the current time, so fee rows locked earlier keep their
            ' original date.
            Dim sqlstr As String = "UPDATE SvcAccount SET LockFeeDate='" & Now() & "' WHERE SvcAccount.HBillID='" & lHBLID & "' AND SvcAccount.LockFeeDate='1900-01-01 00:00:00.000'"
            G_objService.DB_ExecUpdateSQL(sqlstr)
            ' Fee rows that are still unconfirmed are confirmed under the current login from
            ' LG_GetParaStr(101). Rows that are already confirmed keep their earlier person and
            ' date.
            G_objService.DB_ExecUpdateSQL("update SvcAccount set ConfirmFlag=1,ConfirmPersonNo='" & G_objService.LG_GetParaStr(101) & "',ConfirmDate='" & Now() & "' Where ConfirmFlag=0 and HBillID =" & lHBLID)
        Else
            ' Unlocking is allowed only for two fixed values returned by LG_GetParaStr(101). Here
            ' that check runs before the lock flag is examined, so other users get the permission
            ' message even on a bill that is already unlocked.
            If G_objService.LG_GetParaStr(101) <> "110000209" And G_objService.LG_GetParaStr(101) <> "XX" Then
                strErrorMsg = "您无权解锁，请联系管理人员：admin.sample等来进行相应的操作！"
                Return False
            End If
            If MBLCloseFlag = 1 Then
                MBLCloseFlag = 0
                HBillLog(G_objService, lHBLID, "分锁单解锁！")
            Else
                strErrorMsg = "已经解锁！"
                Return False
            End If
        End If
        If SaveToDB() = False Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Same lock and unlock flow as LockMBL, but with three differences. Bills whose MakingDate is
    ''' before the fixed cutoff are rejected. FinFlag must be 1 for both locking and unlocking.
    ''' There is no receivable-fee check, and no fee confirmation is done when locking.
    ''' </summary>
    Public Function LockMBLS(ByVal lHBLID As Integer, ByVal lType As Integer) As Boolean
        If LoadFromDB(lHBLID) = False Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If
        If MakingDate < "2018-10-01" Then
            strErrorMsg = "业务数据制单时间不在操作范围内！"
            Return False
        End If
        If G_objService.SB_MyVal(FinFlag) <> 1 Then
            strErrorMsg = "业务状态需是完成状态！"
            Return False
        End If

        If lType = 1 Then
            If MBLCloseFlag = 0 Then
                MBLCloseFlag = 1
                MBLCloseDate = Now()
                MBLClosePerNo = G_objService.LG_GetParaStr(101)
                HBillLog(G_objService, lHBLID, "分单锁单！")
            Else
                strErrorMsg = "已经锁单！"
                Return False
            End If
            Dim sqlstr As String = "UPDATE SvcAccount SET LockFeeDate='" & Now() & "' WHERE SvcAccount.HBillID='" & lHBLID & "' AND SvcAccount.LockFeeDate='1900-01-01 00:00:00.000'"
            G_objService.DB_ExecUpdateSQL(sqlstr)
        Else
            If MBLCloseFlag = 1 Then
                ' Here the permission check runs only when the bill is actually locked, so an
                ' already unlocked bill reports that state to every user.
                If G_objService.LG_GetParaStr(101) <> "110000209" And G_objService.LG_GetParaStr(101) <> "XX" Then
                    strErrorMsg = "您无权解锁，请联系管理人员：admin.sample等来进行相应的操作！"
                    Return False
                End If
                MBLCloseFlag = 0
                HBillLog(G_objService, lHBLID, "分锁单解锁！")
            Else
                strErrorMsg = "已经解锁！"
                Return False
            End If
        End If
        If SaveToDB() = False Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Same as LockMBLS except that FinFlag is not checked, so bills that are not yet finished can
    ''' be locked or unlocked.
    ''' </summary>
    Public Function LockMBLSGYL(ByVal lHBLID As Integer, ByVal lType As Integer) As Boolean
        If LoadFromDB(lHBLID) = False Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If
        If MakingDate < "2018-10-01" Then
            strErrorMsg = "业务数据制单时间不在操作范围内！"
            Return False
        End If

        If lType = 1 Then
            If MBLCloseFlag = 0 Then
                MBLCloseFlag = 1
                MBLCloseDate = Now()
                MBLClosePerNo = G_objService.LG_GetParaStr(101)
                HBillLog(G_objService, lHBLID, "分单锁单！")
            Else
                strErrorMsg = "已经锁单！"
                Return False
            End If

            Dim sqlstr As String = "UPDATE SvcAccount SET LockFeeDate='" & Now() & "' WHERE SvcAccount.HBillID='" & lHBLID & "' AND SvcAccount.LockFeeDate='1900-01-01 00:00:00.000'"
            G_objService.DB_ExecUpdateSQL(sqlstr)
        Else
            If MBLCloseFlag = 1 Then
                If G_objService.LG_GetParaStr(101) <> "110000209" And G_objService.LG_GetParaStr(101) <> "XX" Then
                    strErrorMsg = "您无权解锁，请联系管理人员：admin.sample等来进行相应的操作！"
                    Return False
                End If
                MBLCloseFlag = 0
                HBillLog(G_objService, lHBLID, "分锁单解锁！")
            Else
                strErrorMsg = "已经解锁！"
                Return False
            End If
        End If
        If SaveToDB() = False Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' If the bill is already linked to an order bill with AirSeaType 3, that order bill gets the
    ''' new vessel values and DR code and the method returns True. Chuan goes to VessleNo and Hang
    ''' to VessleName. In every other case (no link, failed load, another type, or a failed save)
    ''' control falls through to the lookup by master number.
    ''' </summary>
    Public Function CopyMBL(ByVal lHBLID As Integer, ByVal drcode As String, ByVal Chuan As String, ByVal Hang As String) As Boolean
        If LoadFromDB(lHBLID) = False Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If
        Dim o_HBL As New SvcOrderBill
        o_HBL.SetService(G_objService)
        If OrderBillID > 0 Then
            If o_HBL.LoadFromDB(OrderBillID) = True Then
                If o_HBL.AirSeaType = 3 Then
                    o_HBL.VessleNo = Chuan
                    o_HBL.VessleName = Hang
                    o_HBL.DRCode = drcode
                    If o_HBL.SaveToDB() = True Then

                        Return True
                    End If
                End If
            End If
        End If


        Dim lLid As Integer = -1
        ' A dash after the first character is removed by keeping the first 3 and last 8
        ' characters. For example, "123-45678901" becomes "12345678901", which is the form the
        ' query compares against the joined AirCarrierCode and DRCode.
        Dim ldeXi As Integer = drcode.IndexOf("-")
        Dim myDRCode As String = "" '截取青岛的 -
        If ldeXi > 0 Then
            myDRCode = Left(drcode, 3) & Right(drcode, 8)
            drcode = myDRCode
        End If


        Dim strSQL As String = " select orderbillID,airSeatype from SvcOrderBill where deleteflag<>1"
        strSQL = strSQL & " And isnull(rtrim(AirCarrierCode)+rtrim(DRCode),'') ='" & Replace(Trim(drcode), "'", "''") & "'"
        Dim tb As DataTable = G_objService.DB_ExecSelectSQLTable(strSQL)
        If tb Is Nothing Then
        Else
            If tb.Rows.Count > 0 Then
                ' The first matching order bill decides the outcome. AirSeaType 0 refuses the link
                ' with an error; any other type is reused by setting OrderBillID to its ID.
                If G_objService.SB_MyVal(tb.Rows(0)("airSeatype").ToString) = 0 Then
                    strErrorMsg = "请注意，该主单号已经存在，不能添加海运主单！"
                    Return False
                End If
                lLid = tb.Rows(0)("orderbillID").ToString
            End If
        End If
        If lLid > 0 Then
            OrderBillID = lLid
            If SaveToDB() = False Then
                strErrorMsg = MyBase.ErrorMessage
                Return False
            End If
        Else
            '新建
            o_HBL.ObjStatus = SysConst.SysObjStatusConstants.F_NEW
            ' A new order bill is created with AirSeaType 3, the house bill's ImExType and the
            ' dash-stripped DR code. The house bill is then saved pointing to the new ID, so a
            ' failure in the second save leaves the new order bill with no house bill linked to
            ' it.
            o_HBL.AirSeaType = 3
            o_HBL.ImExType = Me.ImExType
            o_HBL.MakingPersonNo = G_objService.LG_GetParaStr(101)
            o_HBL.MakingDate = Now()
            o_HBL.DRCode = drcode
            o_HBL.VessleNo = Chuan
            o_HBL.VessleName = Hang
            If o_HBL.SaveToDB() = True Then
                OrderBillID = o_HBL.OrderBillID
                If SaveToDB() = False Then
                    strErrorMsg = MyBase.ErrorMessage
                    Return False
                End If
            Else
                ' The message is read through the base SvcOrderBill type.
                strErrorMsg = CType(o_HBL, LanleTec.SvcOrderBill).ErrorMessage
                Return False
            End If
        End If
        Return True
    End Function


    ''' <summary>
    ''' Same flow as the four-argument CopyMBL, plus ATA and ATD dates. A dashed number is not
    ''' rewritten; it is matched against AirCarrierCode, a dash and DRCode when the carrier code is
    ''' not empty. Both queries accept only rows with airseatype 0 or above.
    ''' </summary>
    Public Function CopyMBL(ByVal lHBLID As Integer, ByVal drcode As String, ByVal Chuan As String, ByVal Hang As String, ByVal ata As Date, ByVal atd As Date) As Boolean
        If LoadFromDB(lHBLID) = False Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If
        Dim o_HBL As New SvcOrderBill
        o_HBL.SetService(G_objService)
        If OrderBillID > 0 Then
            If o_HBL.LoadFromDB(OrderBillID) = True Then
                If o_HBL.AirSeaType = 3 Then
                    o_HBL.VessleNo = Chuan
                    o_HBL.VessleName = Hang
                    o_HBL.ATADate = ata
                    o_HBL.ATDDate = atd
                    o_HBL.DRCode = drcode
                    If o_HBL.SaveToDB() = True Then

                        Return True
                    End If
                End If
            End If
        End If


        Dim lLid As Integer = -1
        ' The dash test runs on the trimmed value, so leading spaces do not change which query
        ' form is chosen.
        Dim ldeXi As Integer = Trim(drcode).IndexOf("-")
        Dim myDRCode As String = "" '截取青岛的 -

        If ldeXi > 0 Then
            myDRCode = "select  orderbillID,airSeatype from  SvcOrderBill where deleteflag<>1 and airseatype>=0 and (case when AirCarrierCode<>'' then AirCarrierCode+'-'+DRCode else DRCode end)='" & Replace(Trim(drcode), "'", "''") & "'"
        Else
            myDRCode = " select orderbillID,airSeatype from SvcOrderBill where deleteflag<>1  and airseatype>=0 "
            myDRCode = myDRCode & " And isnull(rtrim(AirCarrierCode)+rtrim(DRCode),'') ='" & Replace(Trim(drcode), "'", "''") & "'"
        End If
        Dim tb As DataTable = G_objService.DB_ExecSelectSQLTable(myDRCode)
        If tb Is Nothing Then
        Else
            If tb.Rows.Count > 0 Then
                If G_objService.SB_MyVal(tb.Rows(0)("airSeatype").ToString) = 0 Then
                    strErrorMsg = "请注意，该主单号已经存在，不能添加海运主单！"
                    Return False
                End If
                lLid = tb.Rows(0)("orderbillID").ToString
            End If
        End If
        If lLid > 0 Then
            OrderBillID = lLid
            If SaveToDB() = False Then
                strErrorMsg = MyBase.ErrorMessage
                Return False
            End If
        Else
            '这里修改了，允许拆单的时候不填写主单号   如果为空  也不创建订单
            If Trim(drcode) = "" Then
                ' Setting -1 detaches the house bill from any order bill; the new link is saved
                ' without creating a record.
                OrderBillID = -1
                If SaveToDB() = False Then
                    strErrorMsg = MyBase.ErrorMessage
                    Return False
                End If
            Else
                '新建
                o_HBL.ObjStatus = SysConst.SysObjStatusConstants.F_NEW
                o_HBL.AirSeaType = 3
                o_HBL.ImExType = Me.ImExType
                o_HBL.MakingPersonNo = G_objService.LG_GetParaStr(101)
                o_HBL.MakingDate = Now()
                o_HBL.DRCode = drcode
                o_HBL.VessleNo = Chuan
                o_HBL.VessleName = Hang
                o_HBL.ATADate = ata
                o_HBL.ATDDate = atd
                If o_HBL.SaveToDB() = True Then
                    OrderBillID = o_HBL.OrderBillID
                    If SaveToDB() = False Then
                        strErrorMsg = MyBase.ErrorMessage
                        Return False
                    End If
                Else
                    strErrorMsg = CType(o_HBL, LanleTec.SvcOrderBill).ErrorMessage
                    Return False
                End If
            End If
        End If
        Return True
    End Function


    ''' <summary>
    ''' Performs no lookup by master number. Unless the linked order bill with AirSeaType 3 is
    ''' updated and the method returns early, a new order bill is created that copies the house
    ''' bill's own AirSeaType and ImExType. When that copied type is not 3, a later call fails the
    ''' early type test and creates another order bill.
    ''' </summary>
    Public Function CopyMBLGYL(ByVal lHBLID As Integer, ByVal drcode As String, ByVal Chuan As String, ByVal Hang As String, ByVal ata As Date, ByVal atd As Date) As Boolean

        If LoadFromDB(lHBLID) = False Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If

        Dim o_HBL As New SvcOrderBill
        o_HBL.SetService(G_objService)

        If OrderBillID > 0 Then
            If o_HBL.LoadFromDB(OrderBillID) = True Then
                If o_HBL.AirSeaType = 3 Then
                    o_HBL.VessleNo = Chuan
                    o_HBL.VessleName = Hang
                    o_HBL.ATADate = ata
                    o_HBL.ATDDate = atd
                    o_HBL.DRCode = drcode
                    If o_HBL.SaveToDB() = True Then

                        Return True
                    End If
                End If
            End If
        End If
        Dim lLid As Integer = -1


        If lLid > 0 Then
            OrderBillID = lLid
            If SaveToDB() = False Then
                strErrorMsg = MyBase.ErrorMessage
                Return False
            End If
        Else
            '新建
            o_HBL.ObjStatus = SysConst.SysObjStatusConstants.F_NEW
            o_HBL.AirSeaType = Me.AirSeaType
            o_HBL.ImExType = Me.ImExType
            o_HBL.MakingPersonNo = G_objService.LG_GetParaStr(101)
            o_HBL.MakingDate = Now()
            o_HBL.DRCode = drcode
            o_HBL.VessleNo = Chuan
            o_HBL.VessleName = Hang
            o_HBL.ATADate = ata
            o_HBL.ATDDate = atd
            If o_HBL.SaveToDB() = True Then
                OrderBillID = o_HBL.OrderBillID
                If SaveToDB() = False Then
                    strErrorMsg = MyBase.ErrorMessage
                    Return False
                End If
            Else
                strErrorMsg = CType(o_HBL, LanleTec.SvcOrderBill).ErrorMessage
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns the ManifestDate of the first WMSInMain row for the house bill through the ByRef
    ''' argument. No ORDER BY is given, so which row is first is up to the database. Returns False
    ''' and leaves mddate1 unchanged when the query fails or finds nothing.
    ''' </summary>
    Public Function getMDate(ByVal lmyHbID As Integer, ByRef mddate1 As Date) As Boolean
        Dim sqlstr As String = "select top 1 ManifestDate from WMSInMain   where WMSInMain.HBillID =" & lmyHbID
        Dim tbl As DataTable = G_objService.DB_ExecSelectSQLTable(sqlstr)
        If tbl Is Nothing Then Return False
        If tbl.Rows.Count <= 0 Then Return False
        mddate1 = tbl.Rows(0)("ManifestDate").ToString

        Return True
    End Function

    ''' <summary>
    ''' Toggles the receipt flag: 1 becomes 0, and any other value becomes 1. The date and the
    ''' person from LG_GetParaStr(101) are stamped in both directions. A failed save returns False
    ''' without copying the base ErrorMessage into strErrorMsg.
    ''' </summary>
    Public Function UpReceipt(ByVal HBID As Integer) As Boolean
        If LoadFromDB(HBID) = False Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If
        If HReceiptFlag = 1 Then
            HReceiptFlag = 0
            HReceiptDate = Now()
            HReceiptNo = G_objService.LG_GetParaStr(101)
        Else
            HReceiptFlag = 1
            HReceiptDate = Now()
            HReceiptNo = G_objService.LG_GetParaStr(101)
        End If
        If SaveToDB() = True Then
            Return True
        Else
            Return False
        End If
    End Function
End Class
