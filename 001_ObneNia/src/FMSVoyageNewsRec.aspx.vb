Partial Public Class FMSVoyageNewsRec
    Inherits WelraVio.SysPageBase

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Shared by ShowFrObj, which copies its fields into the controls, and SaveToObj, which copies
    ''' them back.
    ''' </summary>
    Public SOI As New DorneZo.SvcOrderFlightInfo

    Public lMainKey As Integer
    Public lOrderBillID As Integer

    ''' <summary>
    ''' Attaches Page_Load to Load at construction, so it runs on every request, postbacks included,
    ''' after Page_Init.
    ''' </summary>
    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        SOI.SetService(G_objService)
        lMainKey = m_lKeyID
        If Not IsPostBack Then
            If lMainKey > 0 Then
                If SOI.LoadFromDB(lMainKey) Then ShowFrObj() Else m_strErrorMsg = "Load Data Error!" & SOI.ErrorMessage
            End If
            PrvCheck()
        End If
    End Sub

    Private Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
        '
        'CODEGEN: 该调用是 Web 窗体设计器所必需的。
        'Do not modify it using the code editor.
        '
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Server click of the HTML BtnSave; the save itself lives in DoSave.
    ''' </summary>
    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub

    ''' <summary>
    ''' Mirror of SaveToObj over the same ten properties; a field added to only one is lost on a
    ''' show-then-save round trip.
    ''' </summary>
    Private Sub ShowFrObj()
        Me.txtVessleName.value = SOI.VessleName
        Me.txtVoyageNumber.Value = SOI.VoyageNumber
        Me.dtArriveDate.Value = SOI.ArriveDate
        Me.ctVoyageType.value = SOI.VoyageType

        Me.mtLoadingPortNo.Value = SOI.LoadingPortNo
        Me.mtDeliveryPortNo.Value = SOI.DeliveryPortNo
        Me.CtVoyageSituation.Value = SOI.VoyageSituation
        Me.txtVoyageNote.Value = SOI.VoyageNote

        Me.mtLatestPersonNo.Value = SOI.LatestPersonNo
        Me.dtLatestDate.Value = SOI.LatestDate

    End Sub

    Private Sub SaveToObj()

        SOI.VessleName = Me.txtVessleName.value
        SOI.VoyageNumber = Me.txtVoyageNumber.Value
        SOI.ArriveDate = Me.dtArriveDate.Value
        SOI.VoyageType = Me.ctVoyageType.value

        SOI.LoadingPortNo = Me.mtLoadingPortNo.Value
        SOI.DeliveryPortNo = Me.mtDeliveryPortNo.Value
        SOI.VoyageSituation = Me.CtVoyageSituation.Value
        SOI.VoyageNote = Me.txtVoyageNote.Value

        ' Last-changed person and date are taken as posted from the form, not set here.
        SOI.LatestPersonNo = Me.mtLatestPersonNo.Value
        SOI.LatestDate = Me.dtLatestDate.Value


    End Sub

    Private Sub PrvCheck()

    End Sub
    Private Function DoSave() As Boolean
        SOI.SetService(G_objService)
        If m_lKeyID > 0 AndAlso Not SOI.LoadFromDB(m_lKeyID) Then
            m_strErrorMsg = "Save Data But Load Error!" & SOI.ErrorMessage & "Key=" & m_lKeyID
            Return False
        End If
        SaveToObj()
        If Not SOI.SaveToDB() Then
            m_strErrorMsg = "Save Data Error!" & SOI.ErrorMessage
            Return False
        End If
        If m_lKeyID <= 0 Then PageAfterSaveInit(SOI.FlightInfoID)
        Return True
    End Function
End Class
