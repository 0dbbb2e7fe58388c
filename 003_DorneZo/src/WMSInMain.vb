' Extends the inherited header class with deletion routines that remove a header's items first and
' refresh each affected bill before deleting the header. Both delete methods load the header and
' go through its WMSInItem rows. Each item that loads is deleted, and for an item tied to a bill
' they rerun WMSInItem.UpdateInfo and AW_CaculateWMSType. DelInMain also refuses headers whose
' InOutFlag is 0.
Imports System.Data.SqlClient
Imports CalvoBex
Imports LanleTec

Public Class WMSInMain
    Inherits LanleTec.WMSInMain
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
    ''' Returns the InItemID of the first item row for the header, or -1 when the header has none.
    ''' </summary>
    Public Function GetInItemID(ByVal lInMainID As Int32) As Int32
        Dim mytb As DataTable
        Dim lMyInItemID As Int32 = -1

        Dim SqlStr As String = "select InItemID  from WMSInItem where InMainID =" & lInMainID
        mytb = G_objService.DB_ExecSelectSQLTable(SqlStr, False)
        If Not mytb Is Nothing Then
            If mytb.Rows.Count > 0 Then
                lMyInItemID = G_objService.SB_MyVal(mytb.Rows(0)("InItemID"))
            End If
        End If

        Return lMyInItemID
    End Function

    ''' <summary>
    ''' 删除入库单，同时删除分单信息
    ''' </summary>
    Public Function DelWMSInMain(ByVal lMyInMainID As Int32) As Boolean
        Dim mytb As DataTable
        ' One WMSInItem instance is reused for every row; LoadFromDB reloads it for each item.
        Dim myInItem As New WMSInItem
        Dim lInItemID, lHBLID As Int32

        myInItem.SetService(G_objService)

        If Not LoadFromDB(lMyInMainID) Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If

        Dim SqlStr As String = "select InItemID,HBillID  from WMSInItem where InMainID =" & lMyInMainID
        mytb = G_objService.DB_ExecSelectSQLTable(SqlStr, False)
        For Each myDataRow As DataRow In mytb.Rows
            lInItemID = G_objService.SB_MyVal(myDataRow("InItemID"))
            lHBLID = G_objService.SB_MyVal(myDataRow("HBillID"))
            ' Items that fail to load are skipped. The result of Delete is not used, and
            ' UpdateInfo runs after it so the bill is refreshed once the item is gone.
            If myInItem.LoadFromDB(lInItemID) Then
                myInItem.Delete(lInItemID)
                If lHBLID > 0 Then
                    myInItem.UpdateInfo(lHBLID, lMyInMainID)
                    G_objService.DB_ExecSelectSQLTable("exec [dbo].[AW_CaculateWMSType] " + lHBLID.ToString + "," + lInItemID.ToString, False)
                End If
            End If
        Next

        ' The header is deleted last. If this fails, the items deleted above stay deleted.
        If Not Delete(lMyInMainID) Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' 删除入库单，同时删除分单信息
    ''' </summary>
    Public Function DelInMain(ByVal lMyInMainID As Int32) As Boolean
        Dim mytb As DataTable
        Dim myInItem As New WMSInItem
        Dim lInItemID, lHBLID As Int32

        myInItem.SetService(G_objService)

        If Not LoadFromDB(lMyInMainID) Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If

        ' A header with InOutFlag 0 is rejected with a message, and nothing is deleted. Otherwise
        ' the steps are the same as in DelWMSInMain.
        If InOutFlag = 0 Then
            strErrorMsg = "内仓货，请联系管理员来进行相应的操作！"
            Return False
        End If

        Dim SqlStr As String = "select InItemID,HBillID  from WMSInItem where InMainID =" & lMyInMainID
        mytb = G_objService.DB_ExecSelectSQLTable(SqlStr, False)
        For Each myDataRow As DataRow In mytb.Rows
            lInItemID = G_objService.SB_MyVal(myDataRow("InItemID"))
            lHBLID = G_objService.SB_MyVal(myDataRow("HBillID"))
            If myInItem.LoadFromDB(lInItemID) Then
                myInItem.Delete(lInItemID)
                If lHBLID > 0 Then
                    myInItem.UpdateInfo(lHBLID, lMyInMainID)
                    G_objService.DB_ExecSelectSQLTable("exec [dbo].[AW_CaculateWMSType] " + lHBLID.ToString + "," + lInItemID.ToString, False)
                End If
            End If
        Next

        If Not Delete(lMyInMainID) Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If

        Return True
    End Function

End Class
