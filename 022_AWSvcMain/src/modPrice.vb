' Builds a fee group code from a type prefix plus the ID, so type 2 with ID 15 gives Dis15;
' unknown types give just 15.
Option Strict Off
Option Explicit On

Module modPrice
	Public Function GetFeeGroupNo(ByVal lType As Integer, ByVal lID As Integer) As String
		Dim strRet As String
		
		strRet = ""
		Select Case lType
			Case 0
				strRet = "Pri" '主要费用
			Case 1
				strRet = "Con" '代理费用:以前也用Dis代理费
			Case 2
				strRet = "Dis"
			Case 3
				strRet = "DCn" '代理费用
        End Select
		strRet = strRet & lID
		
        GetFeeGroupNo = strRet
	End Function
End Module
