''' <summary>
''' Stamps customs clearance on a house bill. DoCustomDeClear loads the SvcCBPartBill by id. Only
''' while CustomDeClearDate still holds the fixed default date does it record the current time and
''' the LG_GetParaStr(101) value, then save. An already stamped bill returns True without saving,
''' and failures set strErrorMsg.
''' </summary>
Public Class SvcOrderCustom
    Inherits LanleTec.SvcOrderCustom


    Dim strErrorMsg As String
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property
    Public Function DoCustomDeClear(ByVal myHBillID As Integer) As Boolean
        Dim objHBill As New SvcCBPartBill
        objHBill.SetService(Me.G_objService)
        If Not objHBill.LoadFromDB(myHBillID) Then
            strErrorMsg = objHBill.ErrorMessage
            Return False
        End If
        If objHBill.Obj_Custom.CustomDeClearDate = CDate("1900-01-01") Then
            objHBill.Obj_Custom.CustomDeClearPerNo = Me.G_objService.LG_GetParaStr(101)
            objHBill.Obj_Custom.CustomDeClearDate = Now()
        Else
            Return True
        End If

        If Not objHBill.SaveToDB Then
            strErrorMsg = objHBill.ErrorMessage
            Return False
        End If
        Return True
    End Function
End Class
