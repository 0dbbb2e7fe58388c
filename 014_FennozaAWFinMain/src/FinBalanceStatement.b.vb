Partial Public Class FinBalanceStatement
    Partial Friend Class b
        ' The tables and the dimension flags (1 = compare) the row filters g to n read.
        Public zf, zg, zh, zp, zq As DataTable
        Public zi, zj, zk, zl, zm, zn, zo As Integer
    End Class
End Class
