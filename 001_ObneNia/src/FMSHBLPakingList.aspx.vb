Imports CalvoBex
Imports CalvoBex.XmlData
Imports AWSysWebAPI
Imports System.Data.SqlClient
''' <summary>
''' Page class for the packing entry list; apart from the designer wiring it adds no logic of its
''' own.
''' </summary>
Public Class FMSHBLPakingList
    Inherits WelraVio.SysPageBase

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm
    ''' <summary>
    ''' ASP.NET assigns these WithEvents fields from the controls in the markup whose IDs match the
    ''' field names, so renaming one without renaming the control leaves the field Nothing.
    ''' </summary>
    Protected WithEvents Ctllistview1 As WelraVio.CustomControls.CtlListView
    Protected WithEvents BtnSave As System.Web.UI.HtmlControls.HtmlInputButton

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' The load handler is empty, so nothing is loaded or bound here on either the first request or
    ''' a postback.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

End Class

Partial Public Class FMSHBLPakingRec
    Inherits WelraVio.SysPageBase

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm
    ''' <summary>
    ''' These controls come in several kinds: CtlMT, CtlConst and CtlText carry values that are
    ''' copied to and from the record unchanged, while CtlNumber carries a Double.
    ''' </summary>
    Protected WithEvents mtContainerTypeNo As WelraVio.CustomControls.CtlMT
    Protected WithEvents ctConBillStatus As WelraVio.CustomControls.CtlConst
    Protected WithEvents txtCargoName As WelraVio.CustomControls.CtlText
    Protected WithEvents txtContainerCode As WelraVio.CustomControls.CtlText
    Protected WithEvents txtSealCode As WelraVio.CustomControls.CtlText
    Protected WithEvents mtTempratureF As WelraVio.CustomControls.CtlMT
    Protected WithEvents mtTempratureC As WelraVio.CustomControls.CtlMT
    Protected WithEvents mtConObjNo As WelraVio.CustomControls.CtlMT
    Protected WithEvents nmTotalQty As WelraVio.CustomControls.CtlNumber
    Protected WithEvents nmTotalWt As WelraVio.CustomControls.CtlNumber
    Protected WithEvents nmTotalVol As WelraVio.CustomControls.CtlNumber
    Protected WithEvents nmNetWT As WelraVio.CustomControls.CtlNumber
    Protected WithEvents ctPackage As WelraVio.CustomControls.CtlText
    Protected WithEvents ctSOCFlag As WelraVio.CustomControls.CtlConst
    Protected WithEvents nmConWt As WelraVio.CustomControls.CtlNumber
    Protected WithEvents txtSPRemarks As WelraVio.CustomControls.CtlText
    Protected WithEvents CtlTabExt1 As WelraVio.CustomControls.CtlTabExt
    Protected WithEvents BtnSave1 As WelraVio.CustomControls.CtlButton
    Protected WithEvents BtnBack As WelraVio.CustomControls.CtlButton
    Protected WithEvents BtnSave As System.Web.UI.HtmlControls.HtmlInputButton

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region
    ''' <summary>
    ''' This object holds the one container record the form edits; a new one is created with each
    ''' page instance, so it lives for a single request.
    ''' </summary>
    Public oCon As New DorneZo.SvcConBill
    Public lMainKey As Integer
    ''' <summary>
    ''' SaveToObj writes this key into the record's OrderBillID, so it must be set before SaveToObj
    ''' runs.
    ''' </summary>
    Public lKey As Integer

    ''' <summary>
    ''' The constructor attaches Page_Load to the Load event with AddHandler, because this class's
    ''' handler is not declared with Handles MyBase.Load.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        AddHandler Load, AddressOf Page_Load
    End Sub

    ''' <summary>
    ''' The save button posts back to the server, and this handler leaves all the work to DoSave.
    ''' </summary>
    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub
    ''' <summary>
    ''' This copies the record into the controls and is the reverse of SaveToObj, so oCon must
    ''' already hold the record before it is called.
    ''' </summary>
    Private Sub ShowFrObj()
        Me.mtContainerTypeNo.Value = oCon.ContainerTypeNo
        Me.ctConBillStatus.Value = oCon.ConBillStatus
        Me.txtCargoName.Value = oCon.CargoName
        Me.txtContainerCode.Value = oCon.ContainerCode
        Me.txtSealCode.Value = oCon.SealCode
        ' The numeric fields are widened with CDbl because the number controls take a Double; for
        ' example, a TotalQty of 40 is shown as 40.0.
        Me.nmTotalQty.Value = CDbl(oCon.TotalQty)
        Me.nmTotalWt.Value = CDbl(oCon.TotalWt)
        Me.nmTotalVol.Value = CDbl(oCon.TotalVol)
        Me.nmNetWT.Value = CDbl(oCon.NetWT)
        Me.nmConWt.Value = CDbl(oCon.ConWt)
        Me.ctPackage.Value = oCon.Package
        Me.ctSOCFlag.Value = oCon.SOCFlag
        Me.txtSPRemarks.Value = oCon.SPRemarks
        Me.mtTempratureF.Value = oCon.TempratureF
        Me.mtTempratureC.Value = oCon.TempratureC
        Me.mtConObjNo.Value = oCon.ConObjNo
    End Sub
    ''' <summary>
    ''' This copies the edited controls back into oCon, starting with the booking key taken from
    ''' lKey.
    ''' </summary>
    Private Sub SaveToObj()
        oCon.OrderBillID = lKey
        oCon.ContainerTypeNo = Me.mtContainerTypeNo.Value
        oCon.ConBillStatus = Me.ctConBillStatus.Value
        oCon.CargoName = Me.txtCargoName.Value
        oCon.ContainerCode = Me.txtContainerCode.Value
        oCon.SealCode = Me.txtSealCode.Value
        ' CDec turns the control's Double back into the record's numeric type; for example, a
        ' Double of 1250.75 becomes the value 1250.75.
        oCon.TotalQty = CDec(Me.nmTotalQty.Value)
        oCon.TotalWt = CDec(Me.nmTotalWt.Value)
        oCon.TotalVol = CDec(Me.nmTotalVol.Value)
        oCon.NetWT = CDec(Me.nmNetWT.Value)
        oCon.ConWt = CDec(Me.nmConWt.Value)
        oCon.Package = Me.ctPackage.Value
        oCon.SOCFlag = Me.ctSOCFlag.Value
        oCon.SPRemarks = Me.txtSPRemarks.Value
        ' The two temperatures are copied independently of each other, and nothing here derives
        ' one from the other.
        oCon.TempratureF = Me.mtTempratureF.Value
        oCon.TempratureC = Me.mtTempratureC.Value
        oCon.ConObjNo = Me.mtConObjNo.Value
    End Sub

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
