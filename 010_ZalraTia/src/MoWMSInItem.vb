' Looks up data for the inbound warehouse notice print, mostly with the same queries as the truck
' bill module, all run through the shared G_objService. GetHBID links an inbound main record to
' its house bill. Callers can then tell whether there is anything to print before building the
' output.
Option Explicit On
Imports CalvoBex.SysServer
Imports AWSvcMain
Imports CalvoBex
Imports ADODB
Friend Module MoWMSInItem

#Region "120、W料NF位入仓通知单（WMSInItem）" 

#Region "其它" 

    ''' <summary>
    ''' Names are written to PNC and PNE only when an MTPackage row matches. The text result is
    ''' False whenever the query produced a table, empty or not.
    ''' </summary>
    Private Function GetPackageName(ByVal strNo As String, Optional ByRef PNC As String = "", Optional ByRef PNE As String = "") As String

        Dim strSQL As String
        Dim objDT As System.Data.DataTable

        strSQL = "Select PackageNameC ,PackageNameE " & _
                    " From MTPackage" & _
                    " Where PackageNo='" & Replace(strNo, "'", "''") & "'"
        objDT = G_objService.DB_ExecSelectSQLTable(strSQL)

        If Not objDT Is Nothing Then
            If objDT.Rows.Count > 0 Then
                PNC = G_objService.SB_MyTrim(objDT.Rows(0)("PackageNameC"))
                PNE = G_objService.SB_MyTrim(objDT.Rows(0)("PackageNameE"))
            End If
            GetPackageName = False

        Else
            GetPackageName = True
        End If
    End Function
    Private Function GetDanger(ByVal HBID As Integer) As System.Data.DataTable
        Dim strsql As String
        Dim dt As System.Data.DataTable
        strsql = "Select top 1 *  From SvcOrderDanger where  SvcOrderDanger.HBillID='" & (HBID) & "'"
        dt = G_objService.DB_ExecSelectSQLTable(strsql)
        If Not dt Is Nothing Then
            GetDanger = dt
        Else
            GetDanger = dt
        End If
    End Function
    Private Function GetGW(ByVal HBID As Integer) As System.Data.DataTable
        Dim strsql As String
        Dim dt As System.Data.DataTable
        strsql = "Select top 1 TrkAgentNo,SendingAddress ,ProcessFrmDate,ProcessToDate,ActDevDate ,ActSendDate,SingleDate,ClearanceDate,DevPlace,DevPlace from SvcTruckBill ,SvcHBill where  SvcHBill.HBillID=SvcTruckBill.HBillID and TrkOpType=1 AND  SvcHBill.HbillID='" & (HBID) & "'"

        dt = G_objService.DB_ExecSelectSQLTable(strsql)
        If Not dt Is Nothing Then
            GetGW = dt
        Else
            GetGW = dt
        End If
    End Function
    ''' <summary>
    ''' OHBLID is set only when a row is found; otherwise it keeps the caller's value. The result is
    ''' True for a found row. It is False both when the query returns no rows, because the function
    ''' keeps its default, and when the query returns Nothing.
    ''' </summary>
    Public Function GetHBID(ByVal OIVID As Integer, ByRef OHBLID As Integer) As Boolean
        Dim strSQL As String
        Dim Dt As DataTable

        strSQL = "select top 1  WMSInItem.HBillID " & _
                 "from WMSInItem where WMSInItem.InMainID =" & OIVID
        Dt = G_objService.DB_ExecSelectSQLTable(strSQL)
        If Not Dt Is Nothing Then
            If Dt.Rows.Count > 0 Then
                '仅判断是否有数据--即可打印出来
                OHBLID = Dt.Rows(0).Item("hbillid").ToString
                GetHBID = True
            End If
        Else
            GetHBID = False
        End If
    End Function
    Public Function getdate(ByVal times As Date) As String
        ' Works as in the truck bill module: the sentinel date maps to an empty string, and other
        ' dates become year-month-day with a trailing space.
        If times <> "1900-01-01" Then
            Dim d_date As String
            d_date = Format(times, "yyyy-MM-dd ")
            getdate = d_date
        Else
            getdate = ""
        End If
    End Function

#End Region
#End Region

End Module
