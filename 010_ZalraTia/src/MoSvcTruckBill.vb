' Looks up data for the import truck dispatch print. Each query helper runs one SQL statement
' through the shared G_objService and either returns the raw DataTable or reduces its first row to
' a value. GetDanger and GetGW hand the table back to the caller. GetPackageName fills its ByRef
' name arguments. GetFCL and getdate turn stored values into display text. G_objService must be
' set before any query helper runs.
Option Explicit On
Imports CalvoBex.SysServer
Imports AWSvcMain
Imports CalvoBex
Imports ADODB
Friend Module MoSvcTruckBill

#Region "26、派车单（进口）" 

#Region "其它" 

    ''' <summary>
    ''' PNC and PNE keep whatever the caller passed when no MTPackage row matches. The result is a
    ''' Boolean turned into text: False when the query returned a table, even an empty one, and True
    ''' only when it returned Nothing.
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
        ' Only the first danger-goods row of the house bill is asked for. When the query returns
        ' Nothing, the caller gets Nothing back.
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
        ' TrkOpType=1 restricts the join to one kind of truck bill. Top 1 keeps a single row even
        ' if the house bill has several.
        strsql = "Select top 1 TrkAgentNo,SendingAddress ,ProcessFrmDate,ProcessToDate,ActDevDate ,ActSendDate,SingleDate,ClearanceDate,DevPlace,DevPlace from SvcTruckBill ,SvcHBill where  SvcHBill.HBillID=SvcTruckBill.HBillID and TrkOpType=1 AND  SvcHBill.HbillID='" & (HBID) & "'"

        dt = G_objService.DB_ExecSelectSQLTable(strsql)
        If Not dt Is Nothing Then
            GetGW = dt
        Else
            GetGW = dt
        End If
    End Function
    Public Function getdate(ByVal times As Date) As String
        ' A date equal to the sentinel in this comparison becomes an empty string. Any other date
        ' is written as year-month-day followed by a trailing space.
        If times <> "1900-01-01" Then
            Dim d_date As String
            d_date = Format(times, "yyyy-MM-dd ")
            getdate = d_date
        Else
            getdate = ""
        End If
    End Function
    Private Function GetFCL(ByVal lmyHBillID As Integer) As String
        Dim strsql As String
        Dim Dt As DataTable

        strsql = "Select OMSLSOrder.FCLFlag from SvcHBill left join " & _
                 " OMSLSOrder on OMSLSOrder.OMSLSOrderID=SvcHBill.OMSLSOrderID " & _
                 " where svchbill.hbillID=" & lmyHBillID

        Dt = G_objService.DB_ExecSelectSQLTable(strsql)
        If Not Dt Is Nothing Then
            If Dt.Rows.Count > 0 Then
                ' An FCLFlag of 1 gives 散货 (bulk cargo). Any other value, no row or a Nothing
                ' table all give 整箱 (full container).
                If G_objService.SB_MyVal(Dt.Rows(0).Item(0).ToString) = 1 Then
                    GetFCL = "散货"
                Else
                    GetFCL = "整箱"
                End If
            Else
                GetFCL = "整箱"
            End If
        Else
            GetFCL = "整箱"
        End If
    End Function

#End Region
#End Region
End Module
