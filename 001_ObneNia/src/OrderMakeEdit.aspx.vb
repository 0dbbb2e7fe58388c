Imports System.Diagnostics
Imports CalvoBex

Imports CalvoBex.SysConst
Imports CalvoBex.SysTools

''' <summary>
''' Page for editing one number record held in oMBLCode. ShowFrObj copies the record into the
''' controls and SaveToObj copies the controls back, field by field in the same order, so a new
''' field must be added to both.
''' </summary>
Public Class SysCodeRec
    'Class SysCodeRec ---------------------------------------------------------------
    '1 Inherits -------------------------------------------------------------------
    Inherits WelraVio.SysPageBase

#Region " Web Form Designer Generated Code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

#End Region

    '3 Page Property --------------------------------------------------------------
    Public lPrvFromIdx As Integer = -1
    ''' <summary>
    ''' Or sets one bit per allowed operation: crude query, edit, add, delete and the option
    ''' operation.
    ''' </summary>
    Public lPrvValue As PrvFormOperatorConstants = PrvFormOperatorConstants.lw_CrudeQry Or _
                            PrvFormOperatorConstants.lw_Edit Or _
                            PrvFormOperatorConstants.lw_Add Or _
                            PrvFormOperatorConstants.lw_Delete Or _
                            PrvFormOperatorConstants.lw_Opptn

    ''' <summary>
    ''' The initializer builds a new empty record each time the page object is created, so its
    ''' values last only for the current request.
    ''' </summary>
    Public oMBLCode As New AWSvcMain.TsMBLCode

    '4 Page Event -----------------------------------------------------------------
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) _
             Handles MyBase.Init
        '创建页面控件 ----------------------------------------------------------
        InitializeComponent()
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        oMBLCode.SetService(G_objService)
        If IsPostBack = False Then
            If m_lKeyID > 0 Then
                If oMBLCode.LoadFromDB(m_lKeyID) Then ShowFrObj() Else m_strErrorMsg = "Load Data Error!" & oMBLCode.ErrorMessage
            Else
                Call DoNew()
            End If
            PrvChkForm()
        End If
    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        Call DoSave()
    End Sub

    Private Sub BtnNew_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnNew.ServerClick
        Call DoNew()
    End Sub


    Private Function DoNew() As Boolean

        ' ViewState marks the page as holding a new record and clears its key, so the next
        ' postback knows it is not editing an existing one.
        Me.ViewState.Item("VS_ObjStatus") = SysObjStatusConstants.lwSysObjStatus_New
        Me.ViewState.Item("VS_IDKey") = ""

        ' Only the making date, maker and department are prefilled. Every other field keeps its
        ' TsMBLCode default when shown.
        oMBLCode.MakingDate = Now
        ' Parameter 101 supplies the maker and parameter 100 the department.
        oMBLCode.MakingPersonNo = G_objService.LG_GetParaStr(101)
        oMBLCode.DepartmentNo = G_objService.LG_GetParaStr(100)

        ' Push the prefilled record to the controls so the form shows the new defaults.
        Call ShowFrObj()

    End Function

    Private Sub ShowFrObj()
        ctCodeType.Value = oMBLCode.CodeType
        txtMstCode.Value = oMBLCode.MstCode
        txtSubCode.Value = oMBLCode.SubCode
        ctUseFlag.Value = oMBLCode.UseFlag

        dtMakingDate.Value = oMBLCode.MakingDate
        mtMakingPersonNo.Value = oMBLCode.MakingPersonNo

        dtUseDate.Value = oMBLCode.UseDate
        mtUsePersonNo.Value = oMBLCode.UsePersonNo
        mtDepartmentNo.Value = oMBLCode.DepartmentNo
        txtUseNote.Value = oMBLCode.UseNote
        mtWareHouseNo.Value = oMBLCode.WareHouseNo
        mtCarrierNo.Value = oMBLCode.CarrierNo
    End Sub
    ''' <summary>
    ''' Reverse of ShowFrObj: reads each control back into the same property that ShowFrObj filled
    ''' from it.
    ''' </summary>
    Private Sub SaveToObj()

        oMBLCode.CodeType = ctCodeType.Value
        oMBLCode.MstCode = txtMstCode.Value
        oMBLCode.SubCode = txtSubCode.Value
        oMBLCode.UseFlag = ctUseFlag.Value

        oMBLCode.MakingDate = dtMakingDate.Value
        oMBLCode.MakingPersonNo = mtMakingPersonNo.Value

        oMBLCode.UseDate = dtUseDate.Value
        oMBLCode.UsePersonNo = mtUsePersonNo.Value
        oMBLCode.DepartmentNo = mtDepartmentNo.Value
        oMBLCode.UseNote = txtUseNote.Value
        oMBLCode.WareHouseNo = mtWareHouseNo.Value
        oMBLCode.CarrierNo = mtCarrierNo.Value

    End Sub
    Private Sub PrvChkForm()

    End Sub
    Private Function DoSave() As Boolean
        oMBLCode.SetService(G_objService)
        If m_lKeyID > 0 AndAlso Not oMBLCode.LoadFromDB(m_lKeyID) Then
            m_strErrorMsg = "Save Data But Load Error!" & oMBLCode.ErrorMessage & "Key=" & m_lKeyID
            Return False
        End If
        SaveToObj()
        If Not oMBLCode.SaveToDB() Then
            m_strErrorMsg = "Save Data Error!" & oMBLCode.ErrorMessage
            Return False
        End If
        If m_lKeyID <= 0 Then PageAfterSaveInit(oMBLCode.CodeID)
        Return True
    End Function
End Class
