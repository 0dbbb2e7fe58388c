Imports System
Imports System.Data
Imports System.Web
Imports CalvoBex
Imports WelraVio.CustomControls
Imports DorneZo

Partial Public Class FMSMBLPakingRec
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' The container record shared by the page: ShowFrObj copies it into the controls, and
    ''' SaveToObj and TotalQWT write the edited values and recomputed totals back into it.
    ''' </summary>
    Public oCon As New SvcConBill
    Public lMainKey As Integer
    ''' <summary>
    ''' SaveToObj stores lKey in OrderBillID; lMainKey is the ConBillID that TotalQWT sums detail
    ''' lines for.
    ''' </summary>
    Public lKey As Integer
    Public HBID As Integer

    Public Sub New()
        AddHandler Load, AddressOf Page_Load
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oCon.SetService(G_objService)
        lMainKey = m_lKeyID
        If Not IsPostBack Then
            If m_lKeyID > 0 Then
                If oCon.LoadFromDB(m_lKeyID) Then ShowFrObj() Else m_strErrorMsg = "Load Data Error!" & oCon.ErrorMessage
            End If
            PrvCheck()
        End If
    End Sub

#Region " Web 窗体设计器生成的代码 "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '此调用是 Web 窗体设计器所必需的。
        InitializeComponent()

        '在此处放置用户代码以初始化页面
    End Sub

#End Region
    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        Call DoSave()
    End Sub

    ''' <summary>
    ''' The three totals are shown here but SaveToObj never reads them back from their controls, so
    ''' on save they come only from TotalQWT.
    ''' </summary>
    Private Sub ShowFrObj()
        '显示oCon对象到界面
        mtContainerTypeNo.Value = oCon.ContainerTypeNo
        ctConBillStatus.Value = oCon.ConBillStatus
        txtCargoName.Value = oCon.CargoName
        txtContainerCode.Value = oCon.ContainerCode
        txtSealCode.Value = oCon.SealCode
        nmTotalQty.Value = oCon.TotalQty
        nmTotalWt.Value = oCon.TotalWt
        nmTotalVol.Value = oCon.TotalVol
        nmNetWT.Value = oCon.NetWT
        ctPackage.Value = oCon.Package
        ctSOCFlag.Value = oCon.SOCFlag
        txtSPRemarks.Value = oCon.SPRemarks
        nmConWt.Value = oCon.ConWt

    End Sub

    Private Sub SaveToObj()
        oCon.OrderBillID = lKey
        oCon.ContainerTypeNo = mtContainerTypeNo.Value
        oCon.ConBillStatus = ctConBillStatus.Value
        oCon.CargoName = txtCargoName.Value
        oCon.ContainerCode = txtContainerCode.Value
        oCon.SealCode = txtSealCode.Value
        ' CDec gives 0 for an empty Nothing value but raises InvalidCastException for text that is
        ' not a number.
        oCon.NetWT = CDec(nmNetWT.Value)
        oCon.ConWt = CDec(nmConWt.Value)
        oCon.Package = ctPackage.Value
        oCon.SOCFlag = ctSOCFlag.Value
        oCon.SPRemarks = txtSPRemarks.Value
        ' Runs after the edited fields are copied, so the totals come from the stored detail
        ' lines, not from the form.
        Call TotalQWT(lMainKey)

    End Sub

    Function TotalQWT(ByVal lMainKey As Integer) As Boolean
        Dim sSql As String = ""
        Dim dt As DataTable
        Dim SumQty As Integer, SumWt, SumVol As Decimal
        ' SUM over no matching rows returns NULL; the CASE turns that into 0, so a container
        ' without detail lines yields one row of 0, 0, 0.
        sSql = "select (case when sum(SvcConDetail.ConQty) is null then 0 else sum(SvcConDetail.ConQty) end) as ConQty," & _
            "(case when sum(SvcConDetail.ConWt) is null then 0 else sum(SvcConDetail.ConWt) end) as ConWt," & _
            "(case when sum(SvcConDetail.ConVol) is null then 0 else sum(SvcConDetail.ConVol) end) as ConVol" & _
            " from SvcConBill,SvcConDetail where SvcConBill.ConBillID=SvcConDetail.ConBillID" & _
            " and SvcConBill.ConBillID=" & lMainKey
        dt = G_objService.DB_ExecSelectSQLTable(sSql, False)
        If dt IsNot Nothing Then
            ' When no table or row comes back, oCon keeps its earlier totals.
            If dt.Rows.Count > 0 Then
                With dt.Rows(0)
                    SumQty = G_objService.SB_MyVal(.Item("ConQty"))
                    SumWt = G_objService.SB_MyVal(.Item("ConWt"))
                    SumVol = G_objService.SB_MyVal(.Item("ConVol"))

                End With
                ' SumQty is an Integer, so a fractional quantity sum is rounded here.
                oCon.TotalQty = SumQty
                oCon.TotalWt = SumWt
                oCon.TotalVol = SumVol
            End If
        End If
    End Function

    Private Sub PrvCheck()

    End Sub

    Private Function DoSave() As Boolean
        oCon.SetService(G_objService)
        If m_lKeyID > 0 AndAlso Not oCon.LoadFromDB(m_lKeyID) Then
            m_strErrorMsg = "Save Data But Load Error!" & oCon.ErrorMessage & "Key=" & m_lKeyID
            Return False
        End If
        SaveToObj()
        If Not oCon.SaveToDB() Then
            m_strErrorMsg = "Save Data Error!" & oCon.ErrorMessage
            Return False
        End If
        If m_lKeyID <= 0 Then PageAfterSaveInit(oCon.ConBillID)
        Return True
    End Function
End Class
