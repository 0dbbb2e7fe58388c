' Extends the inherited item class with lookups and follow-up updates that keep linked bills
' consistent when warehouse-in items change. UpdateInfo recalculates upward from the in-header to
' the bill and its order bill, then writes stock and warehouse data onto the bill. DelInItem
' deletes one item, then calls AW_CaculateWMSType for its bill. All database access goes through
' G_objService.
Imports System.Data
Imports System.Data.SqlClient
Imports CalvoBex

Public Class WMSInItem
    Inherits LanleTec.WMSInItem
    ''' <summary>
    ''' Filled from MyBase.ErrorMessage when a load or delete in DelInItem fails.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' 获取错误状态
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Returns the HBillID of the first SvcHBill row whose MasterCode equals strJOBNo, or -1 when
    ''' nothing matches. Single quotes are doubled so the job number stays inside the quoted
    ''' literal.
    ''' </summary>
    Public Function SetItemHBLID(ByVal strJOBNo As String) As Int32
        Dim mytb As DataTable
        Dim lMyHBillID As Int32 = -1
        Dim SqlStr As String = "select HBillID from SvcHBill where MasterCode ='" + Replace(strJOBNo, "'", "''") + "'"

        mytb = G_objService.DB_ExecSelectSQLTable(SqlStr, False)
        If Not mytb Is Nothing Then
            If mytb.Rows.Count > 0 Then
                lMyHBillID = G_objService.SB_MyVal(mytb.Rows(0)("HBillID"))
            End If
        End If

        Return lMyHBillID
    End Function

    ''' <summary>
    ''' 入库单更新,同时计算主单、分单的运费和状态
    ''' </summary>
    Public Function UpdateInfo(ByVal lHBLID As Int32, ByVal lInMainID As Int32) As Boolean
        Dim mytb As DataTable
        Dim mydate As DateTime
        Dim mySHBill As New SvcCBPartBill
        Dim myOBill As New SvcCBWholeBill
        mySHBill.SetService(G_objService)
        myOBill.SetService(G_objService)

        ' 1900-01-01 means no in-date was found. The query's isNull returns the same value when no
        ' in-header has an item for this bill, so in both cases the stock update below is skipped.
        mydate = "1900-01-01"
        Dim SqlStr As String = "Select  isNull(Max(WMSInMain.InMainDate),'1900-01-01') as AAA from WMSInMain inner join WMSInItem on WMSInItem.InMainID=WMSInMain.InMainID and WMSInItem.HBillID=" & lHBLID

        mytb = G_objService.DB_ExecSelectSQLTable(SqlStr, False)
        If Not mytb Is Nothing Then
            If mytb.Rows.Count > 0 Then
                mydate = G_objService.DB_MyDate(mytb.Rows(0)("AAA"))
            End If
        End If

        ' Recalculation runs upward: items into their header, the header into the bill, then the
        ' bill into its order bill. Each step continues whether or not the previous one reports
        ' success.
        If Not mySHBill.MakeCalculateInItemToInMain(lInMainID) Then
        End If

        If lHBLID > 0 Then
            If Not mySHBill.MakeCalculateInMainToHBL(lHBLID) Then
            End If
            ' The bill is loaded after recalculating so that OrderBillID and Obj_Stock hold stored
            ' values. A failed load ends the update with False.
            If Not mySHBill.LoadFromDB(lHBLID) Then
                Return False
            End If
            If Not mySHBill.MakeCalculateHBLToOBL(mySHBill.Obj_HBill.OrderBillID) Then
            End If
            If mySHBill.Obj_HBill.OrderBillID > 0 Then
                If myOBill.LoadFromDB(mySHBill.Obj_HBill.OrderBillID) Then
                    myOBill.Obj_OrderBill.EditTimeStamp = SvcComm.DateToStamp(Now())
                    myOBill.SaveToDB()
                End If
            End If
            mySHBill.Obj_HBill.EditTimeStamp = SvcComm.DateToStamp(Now())
            mySHBill.SaveToDB()

            ' Stock is restamped only when a real in-date exists and differs from the stored stock
            ' date. For example, stock date D1 and latest in-date D2 give StockFlag 1 and
            ' StockDate D2. Equal dates leave the saved bill as it is.
            If mySHBill.Obj_Stock.StockDate <> mydate And mydate <> "1900-01-01" Then
                mySHBill.Obj_Stock.StockFlag = 1
                mySHBill.Obj_Stock.StockDate = mydate
                mySHBill.Obj_Stock.StockPerNo = G_objService.LG_GetParaStr(101)
                
                If Not mySHBill.SaveToDB() Then
                    G_objService.Sys_WriteDebug("ErrorMessage", mySHBill.ErrorMessage)
                    Return False
                End If
            End If
        End If

        ' The warehouse number comes from the first in-header row returned for this bill. Whatever
        ' assignment returns, UpdateInfo still returns True.
        If (lHBLID > 0) Then
            Dim SQLStr1 As String
            Dim mytb1 As DataTable
            SQLStr1 = "Select  WareHouseNo from WMSInMain inner join WMSInItem on WMSInItem.InMainID=WMSInMain.InMainID and WMSInItem.HBillID=" & lHBLID

            mytb1 = G_objService.DB_ExecSelectSQLTable(SQLStr1, False)
            If Not mytb1 Is Nothing Then
                If mytb1.Rows.Count > 0 Then
                    If Not assignment(lHBLID, G_objService.SB_MyTrim(mytb1.Rows(0)("WareHouseNo"))) Then
                    End If
                End If
            End If
            
        End If

        Return True
    End Function
    '层位赋值
    Public Function assignment(ByVal HBID As Int32, ByVal CK As String) As Boolean
        assignment = False
        Try
            assignment = G_objService.DB_ExecUpdateSQL("Update svcHBill set WearHouseNo ='" & Replace(CK, "'", "''") & "'   where  SvcHBill.HBillID=" & HBID, False)
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' 删除入库明细
    ''' </summary>
    Public Function DelInItem(ByVal lMyItemID As Int32) As Boolean
        Dim lHBLID As Int32

        ' The item is loaded first so that its HBillID is captured before the row is deleted.
        If Not LoadFromDB(lMyItemID) Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If

        lHBLID = HBillID

        If Not Delete(lMyItemID) Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If

        ' Called only after a successful delete, with the bill ID and the removed item's ID.
        G_objService.DB_ExecSelectSQLTable("exec [dbo].[AW_CaculateWMSType] " + lHBLID.ToString + "," + lMyItemID.ToString, False)

        Return True
    End Function

    Public Shared Function MakInMainCode() As String

    End Function

End Class
