''' <summary>
''' Fills the creator, department, date, transport type and import/export type on first load; the
''' save click reads the transport type back and redirects to the entry page mapped to it. The two
''' handlers share only control values, so save uses whatever the user changed.
''' </summary>
Public Class OMSLogiOrderNew
    Inherits WelraVio.SysPageBase
    Private Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Runs only on the first request, so postbacks keep the user's edits.
        If Not IsPostBack Then
            mtMakingPersonNo.Value = G_objService.LG_GetParaStr(CalvoBex.SysWords.WWWORDER_USERID)
            mtDepartmentNo.Value = G_objService.LG_GetParaStr(CalvoBex.SysWords.WWWORDER_DEPARID_NO)    '制单部门
            dtMakingDate.Value = Now()  '制单日期
            ctAirSeaType.Value = 40
            ' The import/export type comes from the request, passed through SB_MyVal.
            ctImExType.Value = G_objService.SB_MyVal(Request("ImExType"))

        End If
    End Sub

    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        Dim strDefaultUrl As String
        Dim nAirSeaType As CalvoBex.DynEnums.EnumAirSeaType
        nAirSeaType = ctAirSeaType.Value

        Select Case nAirSeaType

            Case CalvoBex.DynEnums.EnumAirSeaType.stSeaSingle
                strDefaultUrl = "../WMSNew/WMSOBLRecInNew.aspx"
            Case CalvoBex.DynEnums.EnumAirSeaType.stSeaWhole
                strDefaultUrl = "../WMSNew/WMSOBLRecOutNew.aspx"
            Case CalvoBex.DynEnums.EnumAirSeaType.stTLT
                strDefaultUrl = "../TMS/TMSOrderBookNew.aspx"

            ' Any transport type other than the three above lands here.
            Case Else
                strDefaultUrl = "../SvcCargo/SvcOBLRecSEWhole.aspx"

        End Select

        Response.Redirect(strDefaultUrl)
    End Sub
End Class
