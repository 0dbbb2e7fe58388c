Imports DorneZo
Imports LanleTec
Imports WelraVio.CustomControls
Imports WelraVio.WelraVioConst
Imports System.Web
Partial Public Class FMSCustomDocRec
    Inherits WelraVio.SysPageBase

#Region " Web Form 设计器生成的代码 "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub
#End Region

    ''' <summary>
    ''' Holds the declaration record that both ShowFrObj and SaveToObj work on: ShowFrObj fills the
    ''' controls from it and SaveToObj writes the controls back into it, so both must act on this
    ''' same instance during a request.
    ''' </summary>
    Public oOCD As New DorneZo.SvcOrderCustomDoc

    Public lMainKey As Integer
    ''' <summary>
    ''' Bill key for the shipment. ShowFrObj passes it to JobNoShow, and SaveToObj stamps it onto
    ''' oOCD.HBillID.
    ''' </summary>
    Public lHBillID As Integer

    ''' <summary>
    ''' The server-side click only hands off to DoSave.
    ''' </summary>
    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        oOCD.SetService(G_objService)
        lMainKey = m_lKeyID
        lHBillID = m_lFatherID
        If lMainKey > 0 Then
            If oOCD.LoadFromDB(lMainKey) Then lHBillID = oOCD.HBillID Else m_strErrorMsg = "Load Data Error!" & oOCD.ErrorMessage
        Else
            oOCD.HBillID = lHBillID
            oOCD.MakingPersonNo = G_objService.LG_GetParaStr(101)
            oOCD.MakingDate = Now
        End If
        If Not IsPostBack Then
            ShowFrObj()
            PrvCheck()
        End If
    End Sub

    Private Function DoSave() As Boolean
        SaveToObj()
        oOCD.LatestPersonNo = G_objService.LG_GetParaStr(101)
        oOCD.LatestDate = Now
        If Not oOCD.SaveToDB() Then
            m_strErrorMsg = "Save Data Error!" & oOCD.ErrorMessage
            Return False
        End If
        If lMainKey <= 0 Then PageAfterSaveInit(oOCD.OrderCustomDocID)
        Return True
    End Function
    ''' <summary>
    ''' Looks up the master job code for lHBillID first, then copies each field of oOCD into its
    ''' matching control. Flags, dates and numbers are passed through as they are, with no
    ''' conversion here.
    ''' </summary>
    Private Sub ShowFrObj()
        JobNoShow(lHBillID)
        txtOrderBillID.Value = oOCD.OrderBillID
        txtHBillID.Value = oOCD.HBillID
        txtCustomDocCode.Value = oOCD.CustomDocCode
        mtCustomDocNo.Value = oOCD.CustomDocNo
        mtLatestPersonNo.Value = oOCD.LatestPersonNo
        dtLatestDate.Value = oOCD.LatestDate
        txtPOSONO.Value = oOCD.POSONO
        txtUNO.Value = oOCD.UNO
        nmTariff.Value = oOCD.Tariff
        nmTaxDuty.Value = oOCD.TaxDuty
        mtExpressCorp.Value = oOCD.ExpressCorp
        txtExpressCode.Value = oOCD.ExpressCode
        txtDoc1Note.Value = oOCD.Doc1Note
        ctCommitFlag.Value = oOCD.CommitFlag
        dtCommitDate.Value = oOCD.CommitDate
        mtCommitPersonNo.Value = oOCD.CommitPersonNo
        ctReturnFlag.Value = oOCD.ReturnFlag
        dtReturnDate.Value = oOCD.ReturnDate
        mtReturnPersonNo.Value = oOCD.ReturnPersonNo
        ctOverFlag.Value = oOCD.OverFlag
        dtOverDate.Value = oOCD.OverDate
        mtOverPersonNo.Value = oOCD.OverPersonNo
        ctGrantFlag.Value = oOCD.GrantFlag
        dtGrantDate.Value = oOCD.GrantDate
        mtGrantPersonNo.Value = oOCD.GrantPersonNo
        mtMakingPersonNo.Value = oOCD.MakingPersonNo
        dtMakingDate.Value = oOCD.MakingDate
        txtCusDocNumber.Value = oOCD.CusDocNumber
        nmconsumption.Value = oOCD.consumption
        nmSpecialtariff.Value = oOCD.Specialtariff
    End Sub

    ''' <summary>
    ''' Does the reverse of ShowFrObj, reading each control back into oOCD.
    ''' </summary>
    Private Sub SaveToObj()
        oOCD.OrderBillID = txtOrderBillID.Value
        oOCD.HBillID = txtHBillID.Value
        oOCD.CustomDocCode = txtCustomDocCode.Value
        oOCD.CustomDocNo = mtCustomDocNo.Value
        oOCD.LatestPersonNo = mtLatestPersonNo.Value
        oOCD.LatestDate = dtLatestDate.Value
        oOCD.POSONO = txtPOSONO.Value
        oOCD.UNO = txtUNO.Value
        oOCD.Tariff = nmTariff.Value
        oOCD.TaxDuty = nmTaxDuty.Value
        oOCD.ExpressCorp = mtExpressCorp.Value
        oOCD.ExpressCode = txtExpressCode.Value
        oOCD.Doc1Note = txtDoc1Note.Value
        oOCD.CommitFlag = ctCommitFlag.Value
        oOCD.CommitDate = dtCommitDate.Value
        oOCD.CommitPersonNo = mtCommitPersonNo.Value
        oOCD.ReturnFlag = ctReturnFlag.Value
        oOCD.ReturnDate = dtReturnDate.Value
        oOCD.ReturnPersonNo = mtReturnPersonNo.Value
        oOCD.OverFlag = ctOverFlag.Value
        oOCD.OverDate = dtOverDate.Value
        oOCD.OverPersonNo = mtOverPersonNo.Value
        oOCD.GrantFlag = ctGrantFlag.Value
        oOCD.GrantDate = dtGrantDate.Value
        oOCD.GrantPersonNo = mtGrantPersonNo.Value
        ' This runs after the txtHBillID copy above, so oOCD.HBillID always ends up as lHBillID,
        ' whatever the text box held.
        oOCD.HBillID = lHBillID
        oOCD.MakingPersonNo = mtMakingPersonNo.Value
        oOCD.MakingDate = dtMakingDate.Value
        oOCD.CusDocNumber = txtCusDocNumber.Value
        oOCD.consumption = nmconsumption.Value
        oOCD.Specialtariff = nmSpecialtariff.Value
    End Sub

    Private Sub PrvCheck()

    End Sub

    ''' <summary>
    ''' Shows the bill's MasterCode in txtMasterCode. The parameter hides the lHBillID field, so the
    ''' caller decides which bill is looked up.
    ''' </summary>
    Public Function JobNoShow(ByVal lHBillID As Integer) As Integer
        Dim strSQL As String
        strSQL = "select MasterCode from SvcHBill where HBillID=" & lHBillID
        Dim dt As DataTable
        dt = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        ' If the table is missing or has no rows, txtMasterCode is left as it was, so a bill with
        ' no match keeps whatever the control already showed.
        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 Then
                Dim dr As DataRow = dt.Rows(0)
                ' Only the first row is read. Its value goes through SB_MyVal and is then stored
                ' as an Integer.
                Dim MastCode As Integer = G_objService.SB_MyVal(dr("MasterCode"))
                txtMasterCode.Value = MastCode
            End If
        End If
    End Function
End Class
