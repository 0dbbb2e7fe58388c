''' <summary>
''' Resolves print settings for one record from request values and exposes them as public fields.
''' Page_Load reads the operation type, form index, main key and attached SQL, then fetches the
''' MyReport system parameter keyed by the current host. It picks the template and display indexes
''' from the PrtTemplet table, or straight from the form index when PrtDir is non-zero.
''' </summary>
Public Class SysPrint
    Inherits WelraVio.SysPageBase

    Public lOPType As Integer
    Public lMainKey As Integer
    Public lFormIndex As Integer
    Public strAttachSQL As String
    Public strPara As String
    Public lTempletIndex As Integer = 0
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim lTest As Integer
        lTest = CInt(G_objService.SB_MyVal(Request("PrtDir")))

        lOPType = G_objService.SB_MyVal(Request("OPType"))
        lFormIndex = G_objService.SB_MyVal(Request("FormIndex"))
        lMainKey = G_objService.SB_MyVal(Request("MainKey"))
        strAttachSQL = G_objService.SB_MyTrim(Request("AttachSQL"))

        ' The port goes into the parameter key only when it is not 80, so a standard-port request
        ' looks up a key with no colon part.
        If Request.Url.Port = 80 Then
            strPara = G_objService.Sys_GetSysPara(100, 0, "MyReport", Request.ServerVariables("SERVER_NAME") & "/" & G_objService.SB_SeperateGetItem(Request.ServerVariables("URL"), 2, "/"))
        Else
            strPara = G_objService.Sys_GetSysPara(100, 0, "MyReport", Request.ServerVariables("SERVER_NAME") & ":" & Request.Url.Port.ToString & "/" & G_objService.SB_SeperateGetItem(Request.ServerVariables("URL"), 2, "/"))
        End If

        ' The value stays -1 when no PrtTemplet row matches FormIndex, and lShowIdx then keeps its
        ' default of 0.
        lTempletIndex = -1
        If lTest = 0 Then
            Dim strSQL As String
            strSQL = "Select TempletIndex,TempletValue From PrtTemplet Where (TempletIndex=" & lFormIndex & ")"
            Dim RsTemp As ADODB.Recordset
            RsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
            If Not RsTemp.EOF Then
                lTempletIndex = G_objService.SB_MyVal(RsTemp.Fields("TempletIndex").Value)

                lShowIdx = G_objService.SB_MyVal(RsTemp.Fields("TempletValue").Value)
            End If
            RsTemp.Close()
        Else
            ' In this case no table lookup happens: FormIndex serves as both the template and the
            ' display index, and OPType is forced to 100 whatever the request sent.
            lTempletIndex = lFormIndex
            lShowIdx = lFormIndex
            lOPType = 100
        End If
    End Sub
    Public lShowIdx As Integer = 0
End Class
