Option Explicit On

Imports AWSvcMain


''' <summary>
''' Edit page for one section: DoSave loads the record named by MainKey, overlays the form and saves
''' it, or saves a new one and hands its number to PageAfterSaveInit.
''' </summary>
Public Class MTSection
    Inherits WelraVio.SysPageBase

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    Private Sub InitializeComponent()

    End Sub


#End Region
    Public oMT As New AWSvcMain.MTSection
    Public lMaintainType As CalvoBex.SysConst.MaintainTypeConstants
    Public lOPType As Integer

    ''' <summary>
    ''' Page_Load is attached with AddHandler rather than a Handles clause; it still runs on each
    ''' request before BtnSave_ServerClick.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oMT.SetService(G_objService)
        Dim strKey As String = G_objService.SB_MyTrim(Request("MainKey"))
        lMaintainType = CType(CInt(G_objService.SB_MyVal(Request("MTType"))), CalvoBex.SysConst.MaintainTypeConstants)
        lOPType = CInt(G_objService.SB_MyVal(Request("OPType")))
        If Not IsPostBack Then
            If strKey.Length > 0 Then
                If oMT.LoadFromDB(strKey) Then ShowFrObj() Else m_strErrorMsg = "Load Data Error!" & oMT.ErrorMessage
            Else
                oMT.ValidFlag = 1
                oMT.MakingDate = Now
                oMT.MakingPersonNo = G_objService.LG_GetParaStr(101)
                ShowFrObj()
            End If
            PrvCheck()
        End If
    End Sub


    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub

    Private Function DoSave() As Boolean

        Dim lKey As String

        lKey = G_objService.SB_MyTrim(Request("MainKey"))
        ' An existing record is reloaded before SaveToObj, so fields not on the form keep their
        ' stored values; success needs no further step.
        If lKey.Length > 0 Then '有主键，从数据库读出
            If oMT.LoadFromDB(lKey) Then
                SaveToObj()
                If oMT.SaveToDB Then
                Else
                    m_strErrorMsg = "Save Data Error!" & oMT.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oMT.ErrorMessage & "Key=" & Convert.ToString(lKey)
            End If
        Else        '新加来的
            SaveToObj()
            If oMT.SaveToDB() Then
                ' Only new records reach PageAfterSaveInit, with the new SectionNo and the MTType
                ' fragment built from lMaintainType.
                PageAfterSaveInit(oMT.SectionNo, "&MTType=" & CInt(lMaintainType).ToString(), 1)
            Else
                m_strErrorMsg = "Save Data Error!" & oMT.ErrorMessage
            End If
        End If


    End Function


    ''' <summary>
    ''' Maps the same eleven fields as SaveToObj, parent and department included; keep both in step
    ''' when adding one.
    ''' </summary>
    Private Sub ShowFrObj()
        txtSectionNo.Value = oMT.SectionNo
        ctValidFlag.Value = oMT.ValidFlag
        txtSectionNameC.Value = oMT.SectionNameC
        txtSectionNameE.Value = oMT.SectionNameE
        txtRemberCode.Value = oMT.RemberCode
        txtNote.Value = oMT.Note
        txtStandarCode.Value = oMT.StandarCode
        mtFatherNo.Value = oMT.FatherNo
        mtDepartMentNo.Value = oMT.DepartmentNo
        mtMakingPersonNo.Value = oMT.MakingPersonNo
        dtMakingDate.Value = oMT.MakingDate
    End Sub

    Private Sub SaveToObj()

        oMT.SectionNo = txtSectionNo.Value
        oMT.ValidFlag = ctValidFlag.Value
        oMT.RemberCode = txtRemberCode.Value
        oMT.SectionNameE = txtSectionNameE.Value
        oMT.SectionNameC = txtSectionNameC.Value
        oMT.Note = txtNote.Value
        oMT.FatherNo = mtFatherNo.Value
        oMT.StandarCode = txtStandarCode.Value
        oMT.DepartmentNo = mtDepartMentNo.Value
        oMT.MakingPersonNo = mtMakingPersonNo.Value
        oMT.MakingDate = dtMakingDate.Value

    End Sub

    Private Sub PrvCheck()
        ' Privilege 1419 is checked against oMT as it stands when PrvCheck is called, then against
        ' the form.
        PageChkPrvObject(1419, oMT)
        PageChkPrvForm(1419)
    End Sub
End Class
