' Returns the total PreItemDtlQty of the MMSOutPreItemDtl rows for one OutPreItemID, read with a
' single aggregate query.
Option Strict Off
Option Explicit On
Imports ADODB
Imports CalvoBex
Module modMMS
    Public Function MMSSubGetAllocateQty(ByVal G_objService As CalvoBex.SysServer, ByVal lOutPreItemID As Integer) As Decimal
        '--------------------------------------------------------
        'Modify 20100203
        '--------------------------------------------------------
        Dim rsTemp As ADODB.Recordset
        Dim strMySQL As String

        ' A SUM without GROUP BY returns one row even when nothing matches, so in that case a NULL
        ' is passed to SB_MyVal.
        strMySQL = "Select SUM(PreItemDtlQty) AS AllocateQty From MMSOutPreItemDtl Where OutPreItemID=" & CStr(lOutPreItemID)
        rsTemp = G_objService.DB_ExecSelectSQL(strMySQL, False)
        If rsTemp.EOF = False Then
            Return G_objService.SB_MyVal(rsTemp.Fields("AllocateQty").Value)
        Else
            Return 0
        End If

    End Function
End Module
