Partial Public Class FinBusinessAnalysis
    ' Divisor of the monthly cells of the subtotal row (小计); 1 keeps them in the unit of the rows
    ' and of the total (合计) row that adds to them.
    Private Const HunBaiFen As Integer = 1
End Class
