Imports System
Imports Fennoza.AWSysPrevlige
Imports Fennoza.SelriLio
Imports WelraVio
Imports CalvoBex.SysConst

Partial Public Class MTDepartment
    Inherits SysPageBase

    ''' <summary>
    ''' Subscribes Page_Load to the page's Load event so that it runs on each request.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        AddHandler Load, AddressOf Page_Load
        AddHandler Load, AddressOf Page_Load
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oMT.SetService(G_objService)
        Dim strKey As String = G_objService.SB_MyTrim(Request("MainKey"))
        lMaintainType = CType(CInt(G_objService.SB_MyVal(Request("MTType"))), MaintainTypeConstants)
        lOPType = CInt(G_objService.SB_MyVal(Request("OPType")))
        If Not IsPostBack Then
            If strKey.Length > 0 Then
                If oMT.LoadFromDB(strKey) Then ShowFrObj() Else m_strErrorMsg = "Load Data Error!" & oMT.ErrorMessage
            Else
                oMT.ValidFlag = 1
                ShowFrObj()
            End If
            PrvCheck()
        End If
    End Sub

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    Private Sub InitializeComponent()

    End Sub

#End Region

    ''' <summary>
    ''' Department record shared by DoSave, DoNew, ShowFrObj and SaveToObj; a new instance is built
    ''' per request, so it holds stored data only after LoadFromDB or after SaveToObj copies the
    ''' controls into it.
    ''' </summary>
    Public oMT As New Fennoza.AWSysPrevlige.MTDepartment

    Public lMaintainType As MaintainTypeConstants

    ''' <summary>
    ''' Chooses SubLevel for a new department in DoSave: 0 gives level 1 and any other value gives
    ''' level 2.
    ''' </summary>
    Public lOPType As Integer

    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub

    ''' <summary>
    ''' Takes one of two paths, chosen by the MainKey request value: a non-empty key reloads that
    ''' record, overlays the form values and updates it; an empty key creates a new record. On
    ''' success VS_ObjStatus becomes SOS_SAVE; on failure m_strErrorMsg gets the object's error
    ''' message and the status is left as it was.
    ''' </summary>
    Private Function DoSave() As Boolean
        Dim strKey As String

        ' A key that is empty after SB_MyTrim takes the new-record path.
        strKey = G_objService.SB_MyTrim(Request("MainKey"))

        If strKey.Length > 0 Then
            ' Loading first means fields not on the form keep their stored values, because
            ' SaveToObj only overwrites the fields it copies.
            If oMT.LoadFromDB(strKey) = True Then
                SaveToObj()
                If oMT.SaveToDB = True Then
                    ViewState("VS_ObjStatus") = SysObjStatusConstants.SOS_SAVE
                Else
                    m_strErrorMsg = "Save Data Error!" & oMT.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oMT.ErrorMessage & "Key=" & Convert.ToString(strKey)
            End If
        Else
            ' SubLevel is set only for new records; for example, lOPType 0 gives level 1.
            If lOPType = 0 Then
                oMT.SubLevel = 1
            Else
                oMT.SubLevel = 2
            End If
            SaveToObj()
            If oMT.SaveToDB = True Then
                ' Passes the new DepartmentNo, plus "&MTType=" followed by the number of
                ' lMaintainType, as an extra query-string fragment.
                PageAfterSaveInit(oMT.DepartmentNo, "&MTType=" & CInt(lMaintainType).ToString, 1)
                ViewState("VS_ObjStatus") = SysObjStatusConstants.SOS_SAVE
            Else
                m_strErrorMsg = "Save Data Error!" & oMT.ErrorMessage
            End If
        End If

    End Function

    Private Function DoNew() As Boolean

        ' Resets both the ViewState status and the key so that a later postback treats the form as
        ' new, then shows the new object's defaults in the controls.
        ViewState("VS_ObjStatus") = SysObjStatusConstants.SOS_NEW
        ViewState("VS_IDKey") = ""

        oMT.ObjStatus = SysObjStatusConstants.SOS_NEW
        ShowFrObj()

    End Function


    ''' <summary>
    ''' Copies oMT properties into the controls; it is the reverse of SaveToObj, so a field added to
    ''' one belongs in the other too.
    ''' </summary>
    Private Sub ShowFrObj()

        txtDepartmentNo.Value = oMT.DepartmentNo


        ctValidFlag.Value = oMT.ValidFlag

        txtDepartmentNameC.Value = oMT.DepartmentNameC

        txtDepartmentNameE.Value = oMT.DepartmentNameE
        txtRemberCode.Value = oMT.RemberCode


        txtNote.Value = oMT.Note

        mtLocatePortNo.Value = oMT.LocatePortNo
        mtCompanyNo.Value = oMT.CompanyNo
        mtLocatePortNo.Value = oMT.LocatePortNo

        txtUSDBankName.Value = oMT.USDBankName
        txtUSDBankCode.Value = oMT.USDBankCode
        txtRMBBankName.Value = oMT.RMBBankName
        txtRMBBankCode.Value = oMT.RMBBankCode
        txtStandarCode.Value = oMT.StandarCode
        ctBaseCurrType.Value = oMT.BaseCurrType
        mtFatherNo.Value = oMT.FatherNo

    End Sub

    ''' <summary>
    ''' Copies control values into oMT; this must run before SaveToDB, since SaveToDB writes what
    ''' oMT holds.
    ''' </summary>
    Private Sub SaveToObj()


        oMT.DepartmentNo = txtDepartmentNo.Value


        oMT.ValidFlag = ctValidFlag.Value

        oMT.RemberCode = txtRemberCode.Value

        oMT.DepartmentNameE = txtDepartmentNameE.Value
        oMT.DepartmentNameC = txtDepartmentNameC.Value


        oMT.Note = txtNote.Value

        oMT.FatherNo = mtFatherNo.Value
        oMT.CompanyNo = mtCompanyNo.Value
        oMT.LocatePortNo = mtLocatePortNo.Value

        oMT.USDBankName = txtUSDBankName.Value
        oMT.USDBankCode = txtUSDBankCode.Value
        oMT.RMBBankName = txtRMBBankName.Value
        oMT.RMBBankCode = txtRMBBankCode.Value
        oMT.StandarCode = txtStandarCode.Value
        oMT.BaseCurrType = ctBaseCurrType.Value


    End Sub

    ''' <summary>
    ''' Checks rights under code 1403, first against the department object and then for the form.
    ''' </summary>
    Private Sub PrvCheck()
        PageChkPrvObject(1403, oMT)

        'Model权限检查
        PageChkPrvForm(1403)
    End Sub

End Class
