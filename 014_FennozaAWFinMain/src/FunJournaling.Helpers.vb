Partial Public Class FunJournaling
    Partial Friend Class bb
        ' The voucher rows and close items the filters read, and the journal that owns them.
        Public afh As DataTable
        Public afj As DataTable
        Public afk As FunJournaling
    End Class

    ''' <summary>
    ''' Holds the subject balance rows of getYEFZ in the order CopyTable receives them.
    ''' </summary>
    Friend Class readYEFZ
        Public yeDt As DataTable
        Public Sub CopyTable(ByVal oRow As DataRow)
            yeDt.ImportRow(oRow)
        End Sub
    End Class
End Class
