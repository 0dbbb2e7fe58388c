Imports LanleTec.ConstValues

Partial Public Class FunJournaling
	Inherits LanleTec.SvcHBill

End Class
