' Extends the invoice-detail record with GetDtlFlowNo, which builds a detail flow number from a
' fixed 8-character prefix, today's yyyyMMdd date and "ZSFMS". Those make 21 characters, matching
' the substring filter, and the running index from SB_GetNextIndex is appended.
Imports CalvoBex

Public Class SvcInvoiceDtl
    Inherits LanleTec.SvcInvoiceDtl

    Private strErrorMsg As String

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' 获取工作单流水号
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetDtlFlowNo() As String
        Dim strPreStr As String = "111MFWIK"
        Dim lRunNo As String

        strPreStr = strPreStr & Format(Now(), "yyyyMMdd")

        strPreStr = strPreStr & "ZSFMS"

        lRunNo = G_objService.SB_GetNextIndex("SvcInvoiceDtl", "InvoiceDtlFlowNo",
                                     "substring(InvoiceDtlFlowNo,1,21)='" & strPreStr & "'and len(InvoiceDtlFlowNo)=25", "0001")

        ' A result longer than four characters is used as the whole number instead of as a suffix.
        If lRunNo.Length > 4 Then
            strPreStr = lRunNo
        Else
            strPreStr = strPreStr & lRunNo
        End If

        Return strPreStr
    End Function

End Class
