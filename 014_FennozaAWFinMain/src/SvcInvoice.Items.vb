Partial Public Class SvcInvoice
    ''' <summary>
    ''' Conditions CheckInvItem tests, one bit each; several can be combined with Or.
    ''' </summary>
    Public Enum InvCheckItem
        ApplyFlag0 = 1          '未提交
        InvoiceType0 = 2        '国内发票(0)
        InvoiceType1 = 4        '国内发票(1)
        InvoiceType2 = 8        '国外发票
        InvoiceSpecies0 = 16    '纸票
        InvoiceSpecies1 = 32    '电票
    End Enum

    ''' <summary>
    ''' True when the invoice meets any of the requested conditions.
    ''' </summary>
    Public Function CheckInvItem(ByVal items As InvCheckItem) As Boolean
        If (items And InvCheckItem.ApplyFlag0) <> 0 AndAlso ApplyFlag = 0 Then Return True
        If (items And InvCheckItem.InvoiceType0) <> 0 AndAlso InvoiceType = 0 Then Return True
        If (items And InvCheckItem.InvoiceType1) <> 0 AndAlso InvoiceType = 1 Then Return True
        If (items And InvCheckItem.InvoiceType2) <> 0 AndAlso InvoiceType = 2 Then Return True
        If (items And InvCheckItem.InvoiceSpecies0) <> 0 AndAlso InvoiceSpecies = 0 Then Return True
        If (items And InvCheckItem.InvoiceSpecies1) <> 0 AndAlso InvoiceSpecies = 1 Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Readies an invoice filled from a query row (SvcCommm.ConvertDataTableToList): it gets the
    ''' service, and with bFromDB it counts as the stored row, so a SaveToDB updates that row.
    ''' </summary>
    Public Sub InitDictDataItem(ByVal objSvc As CalvoBex.SysServer, Optional ByVal bFromDB As Boolean = True)
        SetService(objSvc)
        If bFromDB Then ObjStatus = SysObjStatusConstants.GhostState
    End Sub
End Class
