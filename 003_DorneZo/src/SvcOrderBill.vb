' Extends the master order bill with delete, lock, quantity and master-number checks. DoCancel and
' LockMBL follow the same pattern: load the bill, refuse users whose group is 38, change flags and
' stamp the person and time, write a SysAccLog entry through OrderbillLog, then save. The ISRepeat
' overloads and GetDrcode look for other non-deleted bills with the same number. The four-argument
' ISRepeat and GetDrcode also merge duplicates: they flag one bill deleted and move its house
' bills onto another. Errors are left in strErrorMsg and exposed through ErrorMessage.
Imports System.Data.SqlClient
Imports System.Data.Sql
Public Class SvcOrderBill
    Inherits LanleTec.SvcOrderBill

    Dim strErrorMsg As String


    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' This is a soft delete that sets DeleteFlag to 1, with a date and person. It is refused while
    ''' any house bill under this order bill still has DeleteFlag 0.
    ''' </summary>
    Public Shadows Function DoCancel(ByVal lKey As Integer) As Boolean
        Dim strSQL As String = ""
        Dim TmpRSLCT As ADODB.Recordset
        Dim tmpds As DataTable

        ' The employee number has its quotes doubled before it goes into the SQL. Only the first
        ' group row is tested, so a user in several groups is blocked only when that first row is
        ' 38.
        strSQL = " select UserGroupNo from SysSetUserGroup where EmployeeNo ='" & Replace(Me.G_objService.LG_GetParaStr(101), "'", "''") & "' "
        TmpRSLCT = Me.G_objService.DB_ExecSelectSQL(strSQL, False)
        If TmpRSLCT.EOF = False Then
            If Me.G_objService.SB_MyVal(TmpRSLCT.Fields("UserGroupNo").Value) = 38 Then
                strErrorMsg = "对不起，你的权限只读无法操作哦，喵~"
                Return False
            End If

        End If
        ' Grouping returns one row per distinct flag. For example, house bills flagged 0, 0 and 1
        ' give rows 0 and 1, and the 0 row blocks the delete. With no house bills there are no
        ' rows, so the delete goes ahead.
        strSQL = "select DeleteFlag from SvcHBill  where OrderBillID  =" & lKey & " group by DeleteFlag "
        tmpds = Me.G_objService.DB_ExecSelectSQLTable(strSQL, False)
        If Not tmpds Is Nothing Then
            Dim AB = (From em In tmpds Where em("DeleteFlag") = 0)
            If AB.Count > 0 Then
                strErrorMsg = "请先作废或移除主单下的JOB单！"
                Return False
            End If

        End If
        If Me.LoadFromDB(lKey) = False Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If
        Me.DeleteFlag = 1
        Me.DeleteDate = Now()
        Me.DeletePersonNo = Me.G_objService.LG_GetParaStr(101)
        ' The log line is written before SaveToDB, so it remains even when the save then fails.
        OrderbillLog(Me.G_objService, lKey, "主单删除！")

        If Me.SaveToDB() = False Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If
        Return True
    End Function


    ''' <summary>
    ''' lType 1 locks and any other value unlocks. Either is refused when the bill is already in the
    ''' requested state. Bills made before a fixed cutoff date are refused before the user group
    ''' check. Unlocking resets only the flag, so MBLCloseDate and MBLClosePersonNo keep their lock
    ''' values.
    ''' </summary>
    Public Function LockMBL(ByVal lOBLID As Integer, ByVal lType As Integer) As Boolean
        If Me.LoadFromDB(lOBLID) = False Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If
        If Me.MakingDate < CDate("2018-10-01") Then
            strErrorMsg = "业务数据制单时间不在操作范围内！"
            Return False
        End If
        Dim strSQL As String
        Dim TmpRSLCT As ADODB.Recordset
        strSQL = " select UserGroupNo from SysSetUserGroup where EmployeeNo ='" & Replace(Me.G_objService.LG_GetParaStr(101), "'", "''") & "' "
        TmpRSLCT = Me.G_objService.DB_ExecSelectSQL(strSQL, False)
        If TmpRSLCT.EOF = False Then
            If Me.G_objService.SB_MyVal(TmpRSLCT.Fields("UserGroupNo").Value) = 38 Then
                strErrorMsg = "对不起，你的权限只读无法操作哦，喵~"
                Return False
            End If

        End If
        If lType = 1 Then
            If Me.MBLCloseFlag = 0 Then
                Me.MBLCloseFlag = 1
                Me.MBLCloseDate = Now()
                Me.MBLClosePersonNo = Me.G_objService.LG_GetParaStr(101)
                OrderbillLog(Me.G_objService, lOBLID, "主单锁单！")
            Else
                strErrorMsg = "已经锁单！"
                Return False
            End If

        Else
            If Me.MBLCloseFlag = 1 Then
                Me.MBLCloseFlag = 0
                OrderbillLog(Me.G_objService, lOBLID, "主单锁单解锁！")
            Else
                strErrorMsg = "已经解锁！"
                Return False
            End If
        End If
        If Me.SaveToDB() = False Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' This is Shared, so callers can log against any order bill id without an instance. It returns
    ''' nothing, so a failed log save is not reported.
    ''' </summary>
    Public Shared Sub OrderbillLog(ByVal G_objService As CalvoBex.SysServer,
                                  ByVal lMyOBillID As Integer, ByVal strMyLogMsg As String)
        Dim objLog As New LanleTec.SysAccLog
        objLog.SetService(G_objService)
        objLog.ClearData(False)
        objLog.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStat_New
        objLog.OrderBillID = lMyOBillID 'OrderBillID

        objLog.OperateDate = Now()
        objLog.OperatePersonNo = G_objService.LG_GetParaStr(101)

        objLog.OperateNote = strMyLogMsg
        objLog.SaveToDB()
    End Sub
    ''' <summary>
    ''' Returns 1 when quantity, weight or volume differs from the Obj_SubQty totals of
    ''' SvcCBWholeBill, and 0 otherwise. For example, 10, 500 and 2 against totals of 10, 480 and 2
    ''' gives 1. A failed load also returns 0 but sets strErrorMsg, which is the only way to tell it
    ''' from a match.
    ''' </summary>
    Public Function ChkPreFlag(lMyOrderBillID As Integer, cQty As Decimal, cWT As Decimal, cVol As Decimal) As Integer
        ChkPreFlag = 0

        With Me
            Dim TmpCBWholeBill As SvcCBWholeBill
            TmpCBWholeBill = New SvcCBWholeBill
            TmpCBWholeBill.SetService(Me.G_objService)

            If TmpCBWholeBill.LoadFromDB(lMyOrderBillID) = False Then
                strErrorMsg = TmpCBWholeBill.ErrorMessage
                Return 0
            End If

            With TmpCBWholeBill
                If cQty <> .Obj_SubQty.QuantityCount Then ChkPreFlag = 1

                If cWT <> .Obj_SubQty.WeightCount Then ChkPreFlag = 1

                If cVol <> .Obj_SubQty.VolumnCount Then ChkPreFlag = 1

            End With

        End With

    End Function
    ''' <summary>
    ''' Excludes lMyOBID from the search when it is positive. Types -1 and 0 fail on a match only
    ''' when DRCode is non-empty. Type 1 first requires exactly eight characters, so a
    ''' seven-character code fails before the duplicate check. Any other type returns True.
    ''' </summary>
    Function ISRepeat(ByVal lMyasType As Integer, ByVal lMyDRCode As String, lMyOBID As Integer) As Boolean

        Dim dttable As DataTable
        Dim strSQL As String
        If lMyOBID > 0 Then
            strSQL = "select DRCode from svcOrderBill where SvcOrderBill.DeleteFlag<>1 and DRCode='" & Replace(lMyDRCode, "'", "''") & "' and orderbillID <>" & lMyOBID & " And AirSeaType=" & lMyasType
            dttable = Me.G_objService.DB_ExecSelectSQLTable(strSQL, False)
        Else
            strSQL = "select DRCode from svcOrderBill where SvcOrderBill.DeleteFlag<>1 and DRCode='" & Replace(lMyDRCode, "'", "''") & "' And AirSeaType=" & lMyasType
            dttable = Me.G_objService.DB_ExecSelectSQLTable(strSQL, False)
        End If
        If lMyasType = -1 Then
            If dttable.Rows.Count > 0 Then
                If lMyDRCode <> "" Then
                    strErrorMsg = "主单号填写重复，请仔细检查"
                    Return False
                End If
            End If
        End If
        If lMyasType = 0 Then
            If dttable.Rows.Count > 0 Then
                If lMyDRCode <> "" Then
                    strErrorMsg = "海运主单填写重复，请仔细检查"
                    Return False
                End If
            End If
        End If
        If lMyasType = 1 Then
            If lMyDRCode.Length <> 8 Then
                strErrorMsg = "空运主单需是八位字符，请仔细检查"
                Return False
            End If
            If dttable.Rows.Count > 0 Then
                strErrorMsg = "空运主单填写重复，请仔细检查"
                Return False
            End If

        End If
        Return True
    End Function

    ''' <summary>
    ''' Matches on the trimmed carrier code joined directly to DRCode, across all AirSeaTypes. For
    ''' example, carrier 784 with number 12345678 matches a stored key of 78412345678.
    ''' </summary>
    Function ISRepeat(ByVal lMyasType As Integer, ByVal lMyDRCode As String, lMyOBID As Integer, LmyAircode As String) As Boolean

        Dim dttable As DataTable
        Dim strSQL As String
        If lMyOBID > 0 Then
            strSQL = "select airseatype,DRCode,orderbillID from svcOrderBill where SvcOrderBill.DeleteFlag<>1 and RTrim(AirCarrierCode)+RTrim(DRCode)='" & Replace(LmyAircode, "'", "''") & Replace(lMyDRCode, "'", "''") & "' and orderbillID <>" & lMyOBID
            dttable = Me.G_objService.DB_ExecSelectSQLTable(strSQL, False)
        Else
            strSQL = "select airseatype,DRCode,orderbillID from svcOrderBill where SvcOrderBill.DeleteFlag<>1 and RTrim(AirCarrierCode)+RTrim(DRCode)='" & Replace(LmyAircode, "'", "''") & Replace(lMyDRCode, "'", "''") & "' "
            dttable = Me.G_objService.DB_ExecSelectSQLTable(strSQL, False)
        End If
        Dim ltype As Integer
        Dim ldrcodeid, lnomalid As Integer
        If dttable Is Nothing = False Then
            If dttable.Rows.Count > 0 Then
                For i As Integer = 0 To dttable.Rows.Count - 1
                    ' More than two rows fail at once. With one or two rows, the loop keeps the
                    ' orderbillID of the type 3 row and of the other row.
                    If dttable.Rows.Count > 2 Then
                        strErrorMsg = "主单填写重复，请仔细检查"
                        Return False

                    End If
                    ltype = Me.G_objService.SB_MyVal(dttable.Rows(i)("airseatype").ToString)
                    If ltype = 3 Then
                        ldrcodeid = Me.G_objService.SB_MyVal(dttable.Rows(i)("orderbillID").ToString)
                    Else
                        lnomalid = Me.G_objService.SB_MyVal(dttable.Rows(i)("orderbillID").ToString)
                    End If
                Next
            End If

        End If

        ' When both ids are found, the type 3 bill is flagged deleted and its house bills are
        ' moved to the other bill. This runs before the type checks below, so it happens even when
        ' the method then returns False.
        If ldrcodeid <> 0 AndAlso lnomalid <> 0 Then
            Me.G_objService.DB_ExecUpdateSQL("update svcorderbill set DeleteFlag=1 where orderbilliD=" & ldrcodeid, False)

            Me.G_objService.DB_ExecUpdateSQL("update svchbill set orderbilliD=" & lnomalid & " where orderbilliD=" & ldrcodeid, False)
        End If
        ' These checks use the rows fetched before the merge, so a merged pair still counts as a
        ' duplicate. Unlike the three-argument overload, this one has no type -1 branch.
        If lMyasType = 0 Then
            If dttable.Rows.Count > 0 Then
                If lMyDRCode <> "" Then
                    strErrorMsg = "海运主单填写重复，请仔细检查"
                    Return False
                End If
            End If
        End If
        If lMyasType = 1 Then
            If lMyDRCode.Length <> 8 Then
                strErrorMsg = "空运主单需是八位字符，请仔细检查"
                Return False
            End If
            If dttable.Rows.Count > 0 Then
                strErrorMsg = "空运主单填写重复，请仔细检查"
                Return False
            End If

        End If
        Return True
    End Function
    ''' <summary>
    ''' Returns True whenever the load succeeds, whether or not any duplicates were merged.
    ''' </summary>
    Function GetDrcode(ByVal lMyorderbillID As Integer, Optional ByVal ltype As Integer = -1) As Boolean
        Dim dttable As DataTable
        Dim strSQL As String = ""
        If Me.LoadFromDB(lMyorderbillID) = False Then
            strErrorMsg = "加载失败"
            Return False

        End If
        Dim strDRCodeUpdate As String = ""
        Dim strNomalUpdate As String = ""
        If Me.AirCarrierCode <> "" Then

            If Me.DRCode <> "" Then
                ' The key is AirCarrierCode-DRCode, or DRCode alone when the carrier is empty. For
                ' example, 784 and 12345678 give 784-12345678. Every matching bill is flagged
                ' deleted and its house bills are moved onto this one.
                strSQL = "select  orderbillID from  SvcOrderBill where deleteflag<>1 and  orderbillID<>'" & lMyorderbillID & "' and (case when AirCarrierCode<>'' then AirCarrierCode+'-'+DRCode else DRCode end)='" & Replace(Me.AirCarrierCode, "'", "''") & "-" & Replace(Me.DRCode, "'", "''") & "'"
                dttable = Me.G_objService.DB_ExecSelectSQLTable(strSQL, False)

                If dttable.Rows.Count > 0 Then
                    For i As Integer = 0 To dttable.Rows.Count - 1
                        strDRCodeUpdate = "update svcorderbill set deleteflag=1 where orderbillID='" & Val(dttable.Rows(i)("orderbillID").ToString) & "'"
                        strNomalUpdate = "update svchbill set orderbillID='" & lMyorderbillID & "' where orderbillID='" & Val(dttable.Rows(i)("orderbillID").ToString) & "' "
                        Me.G_objService.DB_ExecUpdateSQL(strDRCodeUpdate, False)
                        Me.G_objService.DB_ExecUpdateSQL(strNomalUpdate, False)
                    Next


                End If
            End If

        End If


        Return True
    End Function
End Class
