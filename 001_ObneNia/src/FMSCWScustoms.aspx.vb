' Passes a positive QueryIndex from the URL to the page's query control as its query index, and
' does nothing else.
Imports ADODB.Recordset
Imports AWSys.Data

Imports AWSys.CommonFunc
Imports AWSys.AWControls

Partial Class FMSCWScustoms
    Inherits WelraVio.SysPageBase

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim mintQueryIndex As Integer
        mintQueryIndex = G_objService.SB_MyVal(Me.Request.QueryString("QueryIndex"))
        If (mintQueryIndex > 0) Then
            Me.CtlQuery1.QryIdx = mintQueryIndex
        End If
    End Sub

End Class
