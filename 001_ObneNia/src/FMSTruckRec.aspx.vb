''' <summary>
''' Page class whose controls map one to one onto the fields of the truck record oTrkCB; ShowFrObj
''' fills the controls from the record and SaveToObj copies them back.
''' </summary>
Public Class FMSTruckRec
    Inherits WelraVio.SysPageBase

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' oTrkCB is created again with every page instance, so its fields hold data for one request
    ''' only unless they are loaded again.
    ''' </summary>
    Public oTrkCB As New DorneZo.TrkCarBill
    Public oTruckBill As New DorneZo.SvcTruckBill

    Public lMainKey As Integer

    Public Sub New()
        ' Load is wired here with AddHandler, not a Handles clause; adding Handles Me.Load to
        ' Page_Load as well would make it run twice.
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oTrkCB.SetService(G_objService)
        lMainKey = m_lKeyID
        If Not IsPostBack Then
            If m_lKeyID > 0 Then
                If oTrkCB.LoadFromDB(m_lKeyID) Then ShowFrObj() Else m_strErrorMsg = "Load Data Error!" & oTrkCB.ErrorMessage
            End If
            PrvCheck()
        End If
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The alert is written only if DoSave returns without throwing.
    ''' </summary>
    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        DoSave()
        Me.Response.Write("<script>alert('Save Successfully!');</script>")
    End Sub

    ''' <summary>
    ''' Copies each field of oTrkCB into its matching control; a field added here must also be added
    ''' to SaveToObj.
    ''' </summary>
    Private Sub ShowFrObj()
        Me.txtCarBillFlowNo.Value = Me.oTrkCB.CarBillFlowNo
        Me.txtCarCode.Value = Me.oTrkCB.CarCode
        Me.ctCarBillStatus.Value = Me.oTrkCB.CarBillStatus
        Me.ctCarType.Value = Me.oTrkCB.CarType
        Me.mtTruckCarrierNo.Value = Me.oTrkCB.TruckCarrierNo
        Me.txtDriverName1.Value = Me.oTrkCB.DriverName1
        Me.txtDriverName2.Value = Me.oTrkCB.DriverName2
        Me.txtLoadAddress.Value = Me.oTrkCB.LoadAddress
        Me.txtDestAddress.Value = Me.oTrkCB.DestAddress
        Me.dtCarPreDepartDate.Value = Me.oTrkCB.CarPreDepartDate
        Me.dtCarActDepartDate.Value = Me.oTrkCB.CarActDepartDate
        Me.mtOpNo.Value = Me.oTrkCB.OpNo
        Me.dtOPDate.Value = Me.oTrkCB.OPDate
        Me.txtOPNote.Value = Me.oTrkCB.OPNote
    End Sub
    ''' <summary>
    ''' Overwrites every field of oTrkCB with whatever the controls hold, blank values included.
    ''' </summary>
    Private Sub SaveToObj()
        Me.oTrkCB.CarBillFlowNo = Me.txtCarBillFlowNo.Value
        Me.oTrkCB.CarCode = Me.txtCarCode.Value
        Me.oTrkCB.CarBillStatus = Me.ctCarBillStatus.Value
        Me.oTrkCB.CarType = Me.ctCarType.Value
        Me.oTrkCB.TruckCarrierNo = Me.mtTruckCarrierNo.Value
        Me.oTrkCB.DriverName1 = Me.txtDriverName1.Value
        Me.oTrkCB.DriverName2 = Me.txtDriverName2.Value
        Me.oTrkCB.LoadAddress = Me.txtLoadAddress.Value
        Me.oTrkCB.DestAddress = Me.txtDestAddress.Value
        Me.oTrkCB.CarPreDepartDate = Me.dtCarPreDepartDate.Value
        Me.oTrkCB.CarActDepartDate = Me.dtCarActDepartDate.Value
        Me.oTrkCB.OpNo = Me.mtOpNo.Value
        Me.oTrkCB.OPDate = Me.dtOPDate.Value
        Me.oTrkCB.OPNote = Me.txtOPNote.Value
    End Sub
    Private Sub PrvCheck()

    End Sub

    Private Function DoSave() As Boolean
        oTrkCB.SetService(G_objService)
        If m_lKeyID > 0 AndAlso Not oTrkCB.LoadFromDB(m_lKeyID) Then
            m_strErrorMsg = "Save Data But Load Error!" & oTrkCB.ErrorMessage & "Key=" & m_lKeyID
            Return False
        End If
        SaveToObj()
        If Not oTrkCB.SaveToDB() Then
            m_strErrorMsg = "Save Data Error!" & oTrkCB.ErrorMessage
            Return False
        End If
        If m_lKeyID <= 0 Then PageAfterSaveInit(oTrkCB.CarBillID)
        Return True
    End Function
End Class
