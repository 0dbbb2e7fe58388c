' Loads the master bill named by the numeric ID text and starts a line-based text message. It
' writes a "GB" header line, then lines whose fields are separated by Chr(12), the form-feed
' character, stamped with the local date and time as yyMMddHHmm.
Option Strict Off
Option Explicit On

Module modAPCBolian
    Public Function GetAPCBolian(ByVal lType As Long, ByVal strOBLIDs As String, ByRef strFileName As String) As String
        Dim objSvcCBWholeBill As New AWSvcMain.SvcCBWholeBill
        Dim objSvcCBPartBill As New AWSvcMain.SvcCBPartBill
        Dim strTemp As String

        objSvcCBWholeBill.SetService(G_objService)
        objSvcCBPartBill.SetService(G_objService)

        objSvcCBWholeBill.LoadFromDB(CDbl(strOBLIDs))

        strTemp = ""
        strTemp = strTemp & "GB" & vbCrLf
        strTemp = strTemp & "AEAEAWB" & Chr(12) & "REALCOSHA" & Chr(12) & "REALCOTPE" & Chr(12) & "AEA" & Format(Today, "yyMMdd") & Format(TimeOfDay, "HHmm") & vbCrLf
        strTemp = strTemp & "AEMAWB" & Chr(12) & "AWB_NO" & Chr(12)
    End Function
End Module
