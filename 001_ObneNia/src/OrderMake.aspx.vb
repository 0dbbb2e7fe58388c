Imports System.Diagnostics
Imports CalvoBex

Imports CalvoBex.SysConst
Imports CalvoBex.SysTools

''' <summary>
''' Page for generating a range of numbers. On the server it only sets the default department and
''' warehouse and the save button's caption, tooltip and click guard.
''' </summary>
Public Class SysCodeMake
    'Class SysCodeMake ---------------------------------------------------------------
    '1 Inherits -------------------------------------------------------------------
    Inherits WelraVio.SysPageBase

#Region " Web Form Designer Generated Code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

#End Region

    '3 Page Property --------------------------------------------------------------
    Public oMBLCode As New AWSvcMain.TsMBLCode

    '4 Page Event -----------------------------------------------------------------
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) _
             Handles MyBase.Init
        '创建页面控件 ----------------------------------------------------------
        InitializeComponent()
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Defaults are filled only on the first request, so values the user changes are kept on
        ' postback.
        If IsPostBack = False Then
            ' Parameter 100 also gives the department default in the edit page's DoNew, so both
            ' pages start from the same department.
            mtDepartmentNo.Value = G_objService.LG_GetParaStr(100)
            mtWareHouseNo.Value = G_objService.LG_GetParaStr(110)
        End If

        '按钮
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        ' Captions are looked up on every request, including postbacks.
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
        ' Any click script placed after this prefix runs only when the client-side isOK() returns
        ' true.
        BtnSave.Attributes("onclick") = "if(isOK())"

    End Sub

    '按起止编号批量生成编号
    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        oMBLCode.SetService(G_objService)
        oMBLCode.CodeType = ctCodeType.Value
        oMBLCode.DepartmentNo = mtDepartmentNo.Value
        oMBLCode.WareHouseNo = mtWareHouseNo.Value
        oMBLCode.CarrierNo = mtCarrierNo.Value
        If oMBLCode.AddCode(txtMstCodeFrom.Value, txtMstCodeTo.Value) Then
            m_strShowMsg = "Successfully!"
        Else
            m_strErrorMsg = oMBLCode.ErrorMessage
        End If
    End Sub

End Class
