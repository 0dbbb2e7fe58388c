' Loads, copies, saves and deletes one SvcOrderBill record through the shared G_objService
' connection, and adds five change-tracked properties. lOrderBillID and lObjStatus are the shared
' state. LoadFromDB fills the fields from the row and marks the object SysObjStatusDBCopy.
' CopyFromDB turns the object into an unsaved SysObjStatusMemory copy with ID -1. SaveToDB then
' picks an insert or an update from that status. Failures mostly return False and add text to
' strErrorMsg, with On Error jumps funnelling into one exit label per method.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices

Imports STTPLComm
Imports CalvoBex
Imports CalvoBex.SysConst
Imports D_DBConService
Imports EvaluationEngine
Imports Fennoza.AWSysScript
Imports Fennoza.FormulaEngine
Imports AWConManage
Imports AWSysPrevlige.SysData

Partial Public Class SvcOrderBill
    Inherits SysBaseCargo

#Region " 属性 - VANType - (int) VanType "

    Public Property VANType() As Integer
        Get
            VANType = lVANType
        End Get
        Set(ByVal Value As Integer)
            ' Only a different value calls ChangeObjStatus, so assigning the current value again
            ' leaves the object's status as it was.
            If lVANType <> Value Then
                lVANType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

#End Region

#Region " 属性 - PreETADate - (DateTime) PreETADate "

    Public Property PreETADate() As Date
        Get
            PreETADate = dtPreETADate
        End Get
        Set(ByVal Value As Date)
            ' The same pattern applies to dates: setting the identical DateTime is not treated as
            ' a change.
            If dtPreETADate <> Value Then
                dtPreETADate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

#End Region

#Region " 属性 - MBarCode - (string) MBarCode "

    Public Property MBarCode() As String
        Get
            MBarCode = strMBarCode
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing and an empty string as equal, so replacing one
            ' with the other does not call ChangeObjStatus.
            If strMBarCode <> Value Then
                strMBarCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

#End Region

#Region " 属性 - SingleType - (int) SingleType "

    Public Property SingleType() As Integer
        Get
            SingleType = lSingleType
        End Get
        Set(ByVal Value As Integer)
            If lSingleType <> Value Then
                lSingleType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

#End Region

#Region " 属性 - CusAgentNo - (string) CusAgentNo "

    Public Property CusAgentNo() As String
        Get
            CusAgentNo = strCusAgentNo
        End Get
        Set(ByVal Value As String)
            ' Same string rule as MBarCode: Nothing and an empty string count as the same agent
            ' number.
            If strCusAgentNo <> Value Then
                strCusAgentNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

#End Region

#Region " 方法 - LoadFromDB - 通过数据库联结恢复对象数据 "

    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo Label_Default

        ' A negative argument means reload the current record. A key of 0 is still queried.
        If lKey < 0 Then
            lKey = lOrderBillID
        End If

        ' If the object has no ID either, the function returns its default False without calling
        ' ClearData or setting strErrorMsg.
        If lKey < 0 Then
            Exit Function
        End If

        LoadFromDB = False

        If G_objService.DB_IsConnect() = True Then
            If LoadDataFromDB(lKey) = True Then
                ' The ID comes from the argument because LoadDataFromDB does not read OrderBillID
                ' from the row.
                lOrderBillID = lKey
                LoadFromDB = True
            Else
                ' A missing row sets no message of its own here. The caller sees False and
                ' whatever strErrorMsg already held, plus any pending runtime error text.
                GoTo Label_Default
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo Label_Default
        End If

        ' Reached only after a successful read. It marks the fields as matching the stored row.
        lObjStatus = SysObjStatusConstants.SysObjStatusDBCopy

        Exit Function

Label_Default:

        ' Every failure that reaches this label, including a missing row or a lost connection,
        ' calls ClearData(False) before returning False.
        Call Me.ClearData(False)

        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
        Exit Function

    End Function

#End Region

#Region " 方法 - CopyFromDB - 通过数据库联结拷贝对象数据 "

    ''' <summary>
    ''' Produces an unsaved duplicate. After success the object has ID -1 and SysObjStatusMemory, so
    ''' the next SaveToDB takes the insert branch and creates a new row.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then
            lKey = lOrderBillID
        End If

        If lKey < 0 Then
            CopyFromDB = False

            Exit Function

        ElseIf (lKey = lOrderBillID) And (lObjStatus = SysObjStatusConstants.SysObjStatusDBCopy) Then
            lOrderBillID = -1
            lObjStatus = SysObjStatusConstants.SysObjStatusMemory

            CopyFromDB = True

            Exit Function

        ElseIf Me.LoadFromDB(lKey) = True Then
            lOrderBillID = -1
            lObjStatus = SysObjStatusConstants.SysObjStatusMemory

            CopyFromDB = True

            Exit Function

        Else
            ' LoadFromDB has already called ClearData(False) on this path, so the object does not
            ' keep its previous values.
            CopyFromDB = False

            Exit Function
        End If

    End Function

#End Region

#Region " 方法 - SaveToDB - 保存对象到数据库 "

    ''' <summary>
    ''' lOrderBillIDsBitCount is used only by AftInsertAttach after a successful insert.
    ''' </summary>
    Public Function SaveToDB(Optional ByVal lOrderBillIDsBitCount As Integer = -1) As Boolean
        On Error GoTo Label_Default

        Dim strSql As String

        If G_objService.DB_IsConnect() = True Then
            ' The status chooses the action. Memory inserts. DBChange updates with extra
            ' statements. DBCopy writes only when AutoFix(0) returns True. Any other value fails.
            Select Case lObjStatus

                Case SysObjStatusConstants.SysObjStatusMemory
                    ' CheckOBLData and SetFlowNo run before GetInsertSQL builds the statement, so
                    ' anything they set on the object is part of it.
                    CheckOBLData()
                    Call SetFlowNo()
                    strSql = GetInsertSQL()
                    ' The returned ID overwrites lOrderBillID even when it is 0 or negative. In
                    ' that case the status stays Memory, so a later call inserts again.
                    lOrderBillID = G_objService.DB_GetInsertID(strSql, False)
                    If lOrderBillID > 0 Then
                        ' The status becomes DBCopy before the follow-up calls. If one of them
                        ' raises an error, the handler returns False even though the row exists
                        ' and the object already holds its new ID.
                        lObjStatus = SysObjStatusConstants.SysObjStatusDBCopy
                        Call AftInsertAttach(lOrderBillIDsBitCount)
                        Call InsertOrderOperate(lOrderBillID)
                        Call UpdateToVslvoyage(lOrderBillID)
                        SaveToDB = True
                    Else
                        ' This path returns False without passing through the handler, so no
                        ' runtime error text is appended, only the failed SQL.
                        strErrorMsg = "新增数据错误!" & strSql
                    End If
                    Exit Function

                Case SysObjStatusConstants.SysObjStatusDBChange
                    CheckOBLData()
                    ' AutoFix(0)'s result is ignored here, because the update runs anyway for a
                    ' changed object.
                    AutoFix(0)
                    strSql = GetUpdateSQL() & vbCrLf
                    ' The update, GetPreOrderString's text and the optional log statement are sent
                    ' as one batch through a single DB_ExecUpdateSQL call.
                    strSql &= GetPreOrderString()
                    If strOBLChangeLog.Length > 0 Then
                        ' The change is also written to the log, but only after the batch succeeds.
                        strSql &= vbCrLf & modSysLog.GetAccLogSQL(G_objService, lOrderBillID, 304, strOBLChangeLog, "", "", "", "", 0D, 0, "", "")
                    End If

                    If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                        lObjStatus = SysObjStatusConstants.SysObjStatusDBCopy
                        SaveToDB = True
                        If strOBLChangeLog.Length > 0 Then G_objService.LG_WriteToLog(strOBLChangeLog, lOrderBillID)
                        ' UpdateToVslvoyage runs on both the insert and the update path, and only
                        ' after the row has been written.
                        Call UpdateToVslvoyage(lOrderBillID)
                    Else
                        strErrorMsg = "更新数据错误!" & strSql
                        GoTo Label_Default
                    End If
                    Exit Function

                Case SysObjStatusConstants.SysObjStatusDBCopy
                    ' An unchanged object is written only when AutoFix(0) returns True. Otherwise
                    ' no SQL runs and the method still returns True. The status stays DBCopy in
                    ' both cases.
                    If AutoFix(0) = True Then
                        strSql = GetUpdateSQL()
                        If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                            SaveToDB = True
                        Else
                            strErrorMsg = "更新数据错误!" & strSql
                            GoTo Label_Default
                        End If
                    End If
                    SaveToDB = True
                    Exit Function

                Case Else
                    ' Any other status is rejected without touching the database.
                    strErrorMsg = "当前对象状态错误!"
                    GoTo Label_Default

            End Select

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo Label_Default
        End If

        Exit Function

Label_Default:

        ' The message is built by appending, so text set earlier in the call, such as the failed
        ' SQL, comes before the runtime error description.
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
        Exit Function

    End Function

#End Region

#Region " 方法 - Delete - 删除数据库联结中的对象数据 "

    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo Label_Default
        If lKey < 0 Then
            lKey = lOrderBillID
        End If

        ' Unlike LoadFromDB, the key must be at least 1, so 0 is rejected here with a prompt
        ' message.
        If lKey < 1 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False

        If G_objService.DB_IsConnect() = True Then
            ' DeleteOrderBill's result is returned unchanged. A False from it does not go through
            ' the handler.
            Delete = DeleteOrderBill(lKey)

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo Label_Default
        End If

        ' ClearData(False) runs whenever a connection exists, whatever DeleteOrderBill returned,
        ' and even when lKey names a different record from the one this object holds.
        Call Me.ClearData(False)

        Exit Function

Label_Default:

        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
        Exit Function

    End Function

#End Region

#Region " 过程 - LoadDataFromDB - 从数据库中加载对象数据 "

    ''' <summary>
    ''' Reads one row by key and copies its columns into the backing fields. It returns True only
    ''' when the row exists and every column read succeeds, because any error leaves the return
    ''' value at its default False.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo Label_Default

        Dim LoadDataFromDBRet As Boolean

        Dim rsTmp As ADODB.Recordset
        ' SELECT * fetches the whole row. Each column named below must exist in the table, or the
        ' error handler ends the load.
        rsTmp = G_objService.DB_ExecSelectSQL("Select * From SvcOrderBill Where OrderBillID = " & lKey, False)

        ' No matching row makes the function return False. The recordset is closed on this
        ' path.
        If rsTmp.EOF Then
            LoadDataFromDBRet = False
            rsTmp.Close()

            Exit Function
        End If

        ' This flag is copied into the return value only at the end. An error midway therefore
        ' returns False, with the fields before the failing column already overwritten.
        LoadDataFromDBRet = True

        ' Values are converted by G_objService helpers according to the field prefix: SB_MyVal for
        ' l fields, SB_MyTrim for str fields and DB_MyDate for dt fields.
        lOrderCargoNameID = G_objService.SB_MyVal(rsTmp.Fields("OrderCargoNameID").Value)
        lOMSLSOrderID = G_objService.SB_MyVal(rsTmp.Fields("OMSLSOrderID").Value)
        lOrderCustomID = G_objService.SB_MyVal(rsTmp.Fields("OrderCustomID").Value)
        lOrderCustomerID = G_objService.SB_MyVal(rsTmp.Fields("OrderCustomerID").Value)
        lOrderQuantityID = G_objService.SB_MyVal(rsTmp.Fields("OrderQuantityID").Value)
        lOrderSubQtyID = G_objService.SB_MyVal(rsTmp.Fields("OrderSubQtyID").Value)
        lOrderProfitID = G_objService.SB_MyVal(rsTmp.Fields("OrderProfitID").Value)
        lOrderShipperID = G_objService.SB_MyVal(rsTmp.Fields("OrderShipperID").Value)
        lHBillID = G_objService.SB_MyVal(rsTmp.Fields("HBillID").Value)
        lOrderAirID = G_objService.SB_MyVal(rsTmp.Fields("OrderAirID").Value)
        lOrderSeaID = G_objService.SB_MyVal(rsTmp.Fields("OrderSeaID").Value)
        lOrderPortID = G_objService.SB_MyVal(rsTmp.Fields("OrderPortID").Value)
        lTruckBillID = G_objService.SB_MyVal(rsTmp.Fields("TruckBillID").Value)
        lOrderDangerID = G_objService.SB_MyVal(rsTmp.Fields("OrderDangerID").Value)
        lOrderStockID = G_objService.SB_MyVal(rsTmp.Fields("OrderStockID").Value)
        lOrderDisVslvoyageID = G_objService.SB_MyVal(rsTmp.Fields("OrderDisVslvoyageID").Value)
        lAirSeaType = G_objService.SB_MyVal(rsTmp.Fields("AirSeaType").Value)
        lImExType = G_objService.SB_MyVal(rsTmp.Fields("ImExType").Value)
        lWholePartType = G_objService.SB_MyVal(rsTmp.Fields("WholePartType").Value)
        lMBLDeliveryType = G_objService.SB_MyVal(rsTmp.Fields("MBLDeliveryType").Value)
        strOrderBillCode = G_objService.SB_MyTrim(rsTmp.Fields("OrderBillCode").Value)
        strSubOrderBillCode = G_objService.SB_MyTrim(rsTmp.Fields("SubOrderBillCode").Value)
        strDRCode = G_objService.SB_MyTrim(rsTmp.Fields("DRCode").Value)
        dtMakingDate = G_objService.DB_MyDate(rsTmp.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsTmp.Fields("MakingPersonNo").Value)
        dtLatestDate = G_objService.DB_MyDate(rsTmp.Fields("LatestDate").Value)
        strLatestPersonNo = G_objService.SB_MyTrim(rsTmp.Fields("LatestPersonNo").Value)
        lTransModeType = G_objService.SB_MyVal(rsTmp.Fields("TransModeType").Value)
        lMstPayModeType = G_objService.SB_MyVal(rsTmp.Fields("MstPayModeType").Value)
        lSubPayModeType = G_objService.SB_MyVal(rsTmp.Fields("SubPayModeType").Value)
        strMstPayModeName = G_objService.SB_MyTrim(rsTmp.Fields("MstPayModeName").Value)
        strAgentNo = G_objService.SB_MyTrim(rsTmp.Fields("AgentNo").Value)
        strOPNo = G_objService.SB_MyTrim(rsTmp.Fields("OPNo").Value)
        strSalesNo = G_objService.SB_MyTrim(rsTmp.Fields("SalesNo").Value)
        strVessleName = G_objService.SB_MyTrim(rsTmp.Fields("VessleName").Value)
        strVoyage = G_objService.SB_MyTrim(rsTmp.Fields("Voyage").Value)
        dtShippingDate = G_objService.DB_MyDate(rsTmp.Fields("ShippingDate").Value)
        dtArriveDate = G_objService.DB_MyDate(rsTmp.Fields("ArriveDate").Value)
        strLinerNo = G_objService.SB_MyTrim(rsTmp.Fields("LinerNo").Value)
        strCarrierNo = G_objService.SB_MyTrim(rsTmp.Fields("CarrierNo").Value)
        strAirCarrierCode = G_objService.SB_MyTrim(rsTmp.Fields("AirCarrierCode").Value)
        strOrderAgentNo = G_objService.SB_MyTrim(rsTmp.Fields("OrderAgentNo").Value)
        lStatusOrderBillType = G_objService.SB_MyVal(rsTmp.Fields("StatusOrderBillType").Value)
        strDepartmentNo = G_objService.SB_MyTrim(rsTmp.Fields("DepartmentNo").Value)
        strOrderBillNote = G_objService.SB_MyTrim(rsTmp.Fields("OrderBillNote").Value)
        strMBLNote = G_objService.SB_MyTrim(rsTmp.Fields("MBLNote").Value)
        lMBLCloseFlag = G_objService.SB_MyVal(rsTmp.Fields("MBLCloseFlag").Value)
        dtMBLCloseDate = G_objService.DB_MyDate(rsTmp.Fields("MBLCloseDate").Value)
        strMBLClosePersonNo = G_objService.SB_MyTrim(rsTmp.Fields("MBLClosePersonNo").Value)
        lOverFlag = G_objService.SB_MyVal(rsTmp.Fields("OverFlag").Value)
        dtOverDate = G_objService.DB_MyDate(rsTmp.Fields("OverDate").Value)
        strOverPersonNo = G_objService.SB_MyTrim(rsTmp.Fields("OverPersonNo").Value)
        strClassNo = G_objService.SB_MyTrim(rsTmp.Fields("ClassNo").Value)
        strVessleNameC = G_objService.SB_MyTrim(rsTmp.Fields("VessleNameC").Value)
        lOBLInnerType = G_objService.SB_MyVal(rsTmp.Fields("OBLInnerType").Value)
        lOrderOperateID = G_objService.SB_MyVal(rsTmp.Fields("OrderOperateID").Value)
        strVessleNo = G_objService.SB_MyTrim(rsTmp.Fields("VessleNo").Value)
        strVessleCode = G_objService.SB_MyTrim(rsTmp.Fields("VessleCode").Value)
        dtPortOverDate = G_objService.DB_MyDate(rsTmp.Fields("PortOverDate").Value)
        lOperateType = G_objService.SB_MyVal(rsTmp.Fields("OperateType").Value)
        lOperateResult = G_objService.SB_MyVal(rsTmp.Fields("OperateResult").Value)
        lOrderVslvoyageID = G_objService.SB_MyVal(rsTmp.Fields("OrderVslvoyageID").Value)
        strOverCode = G_objService.SB_MyTrim(rsTmp.Fields("OverCode").Value)
        dtTrcRealETADate = G_objService.DB_MyDate(rsTmp.Fields("TrcRealETADate").Value)
        dtTrcIssueNotiDate = G_objService.DB_MyDate(rsTmp.Fields("TrcIssueNotiDate").Value)
        dtTrcDeVanDate = G_objService.DB_MyDate(rsTmp.Fields("TrcDeVanDate").Value)
        strTrcMBadNote = G_objService.SB_MyTrim(rsTmp.Fields("TrcMBadNote").Value)
        lWebMBLFlag = G_objService.SB_MyVal(rsTmp.Fields("WebMBLFlag").Value)
        dtWebMBLDate = G_objService.DB_MyDate(rsTmp.Fields("WebMBLDate").Value)
        strWebMBLPersonNo = G_objService.SB_MyTrim(rsTmp.Fields("WebMBLPersonNo").Value)
        dtTrcATDDate = G_objService.DB_MyDate(rsTmp.Fields("TrcATDDate").Value)
        lLockFeeFlag = G_objService.SB_MyVal(rsTmp.Fields("LockFeeFlag").Value)
        dtLockFeeDate = G_objService.DB_MyDate(rsTmp.Fields("LockFeeDate").Value)
        strLockFeePersonNo = G_objService.SB_MyTrim(rsTmp.Fields("LockFeePersonNo").Value)
        strOP1No = G_objService.SB_MyTrim(rsTmp.Fields("OP1No").Value)
        strOP2No = G_objService.SB_MyTrim(rsTmp.Fields("OP2No").Value)
        strOP3No = G_objService.SB_MyTrim(rsTmp.Fields("OP3No").Value)
        strOP4No = G_objService.SB_MyTrim(rsTmp.Fields("OP4No").Value)
        strOP5No = G_objService.SB_MyTrim(rsTmp.Fields("OP5No").Value)
        strSubDepNo = G_objService.SB_MyTrim(rsTmp.Fields("SubDepNo").Value)
        strSectionNo = G_objService.SB_MyTrim(rsTmp.Fields("SectionNo").Value)
        lMOut1ID = G_objService.SB_MyVal(rsTmp.Fields("MOut1ID").Value)
        lMOut2ID = G_objService.SB_MyVal(rsTmp.Fields("MOut2ID").Value)
        lMOut3ID = G_objService.SB_MyVal(rsTmp.Fields("MOut3ID").Value)
        ' These five back the properties at the top of the file. Writing the fields directly
        ' instead of through the setters means loading never calls ChangeObjStatus.
        lVANType = G_objService.SB_MyVal(rsTmp.Fields("VANType").Value)
        dtPreETADate = G_objService.DB_MyDate(rsTmp.Fields("PreETADate").Value)
        strMBarCode = G_objService.SB_MyTrim(rsTmp.Fields("MBarCode").Value)
        lSingleType = G_objService.SB_MyVal(rsTmp.Fields("SingleType").Value)
        strCusAgentNo = G_objService.SB_MyTrim(rsTmp.Fields("CusAgentNo").Value)
        ' The recordset is closed before the return value is set. Nothing after this line can fail
        ' on the open cursor.
        rsTmp.Close()

        LoadDataFromDB = LoadDataFromDBRet
        Exit Function

Label_Default:

        strErrorMsg = strErrorMsg & ErrorToString()
        ' The recordset is closed only if it exists and is still open, because the error may have
        ' come from the query itself or after the Close call.
        If Not rsTmp Is Nothing Then
            If (rsTmp.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then rsTmp.Close()
        End If
        Exit Function

    End Function

#End Region

End Class
