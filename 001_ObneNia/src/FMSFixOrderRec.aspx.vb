Imports WelraVio
Imports CalvoBex
Imports CalvoBex.SvrFunc
Imports DorneZo
Imports LanleTec

Public Class FMSFixOrderRec
    Inherits SysPageBase

    'Web 窗体设计器所必需的占位符声明。
    Private designerPlaceholderDeclaration As System.Object

    Public oHBL As New DorneZo.SvcCBPartBill
    ''' <summary>
    ''' Key of the bill being edited, read from the MainKey request value on every request,
    ''' postbacks included; a value of zero or less is treated as a new bill.
    ''' </summary>
    Public lMainKey As Integer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
        'CODEGEN: 该方法调用是 Web 窗体设计器所必需的
        '不要使用代码编辑器修改它。
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Only the first request fills the controls. With a positive key the bill is loaded and shown;
    ''' otherwise ShowFrObj shows the empty object's values. On postback the controls are left as
    ''' posted, so SaveToObj reads the user's edits.
    ''' </summary>
    Private Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        oHBL.SetService(G_objService)
        lMainKey = G_objService.SB_MyVal(Request("MainKey"))
        If IsPostBack = False Then
            If lMainKey > 0 Then

                If (oHBL.LoadFromDB(lMainKey)) Then
                    ShowFrObj()
                Else
                    ' On a failed load the message is kept in m_strErrorMsg and also written
                    ' straight into the response, and the controls are not filled.
                    m_strErrorMsg = "Load Data Error!" & oHBL.ErrorMessage
                    Response.Write(oHBL.ErrorMessage)

                End If

            Else
                ShowFrObj()
            End If
        Else

        End If
        PrvCheck()

    End Sub

    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub

    ''' <summary>
    ''' For a new bill (key zero or less), the object is reset, marked new and filled from the
    ''' posted controls, then saved. On success PageAfterSaveInit receives the HBillID of the saved
    ''' bill.
    ''' </summary>
    Private Function DoSave() As Boolean
        If lMainKey > 0 Then
            oHBL.SetService(G_objService)
            If oHBL.LoadFromDB(lMainKey) Then


            End If
        Else
            oHBL.SetService(G_objService)
            oHBL.ClearData()
            oHBL.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_New
            SaveToObj()

            If oHBL.SaveToDB() Then
                PageAfterSaveInit(oHBL.Obj_HBill.HBillID, "", 0)
            Else
                ' A save failure is only stored in m_strErrorMsg and is not written to the
                ' response, unlike a load failure.
                m_strErrorMsg = "Save Data Error!" & oHBL.ErrorMessage
            End If
        End If
    End Function
    ''' <summary>
    ''' Copies the bill, customer and port fields into the controls. SaveToObj mirrors this field by
    ''' field, so a field added here must also be added there, or its edits are lost on save.
    ''' </summary>
    Private Sub ShowFrObj()
        txtBLCode.Value = oHBL.Obj_HBill.BLCode
        txtPOSONO.Value = oHBL.Obj_HBill.POSONO
        mtMakingPersonNo.Value = oHBL.Obj_HBill.MakingPersonNo
        dtMakingDate.Value = oHBL.Obj_HBill.MakingDate
        mtCustomerNo.Value = oHBL.Obj_Customer.CustomerNo
        mtLatestPersonNo.Value = oHBL.Obj_HBill.LatestPersonNo
        dtLatestDate.Value = oHBL.Obj_HBill.LatestDate
        txtContactor.Value = oHBL.Obj_Customer.Contactor
        txtTel.Value = oHBL.Obj_Customer.Tel
        txtFax.Value = oHBL.Obj_Customer.Fax
        mtLoadingPortNo.Value = oHBL.Obj_Port.LoadingPortNo
        mtDeliveryPortNo.Value = oHBL.Obj_Port.DeliveryPortNo
        dtETDDate.Value = oHBL.Obj_HBill.ETDDate
        dtETADate.Value = oHBL.Obj_HBill.ETADate
    End Sub

    Private Sub SaveToObj()
        oHBL.Obj_HBill.BLCode = txtBLCode.Value
        oHBL.Obj_HBill.POSONO = txtPOSONO.Value
        oHBL.Obj_HBill.MakingPersonNo = mtMakingPersonNo.Value
        oHBL.Obj_HBill.MakingDate = dtMakingDate.Value
        oHBL.Obj_Customer.CustomerNo = mtCustomerNo.Value
        oHBL.Obj_HBill.LatestPersonNo = mtLatestPersonNo.Value
        oHBL.Obj_HBill.LatestDate = dtLatestDate.Value
        oHBL.Obj_Customer.Contactor = txtContactor.Value
        oHBL.Obj_Customer.Tel = txtTel.Value
        oHBL.Obj_Customer.Fax = txtFax.Value
        oHBL.Obj_Port.LoadingPortNo = mtLoadingPortNo.Value
        oHBL.Obj_Port.DeliveryPortNo = mtDeliveryPortNo.Value
        oHBL.Obj_HBill.ETDDate = dtETDDate.Value
        oHBL.Obj_HBill.ETADate = dtETADate.Value

    End Sub

    Private Sub PrvCheck()
    End Sub

End Class
