' Edits a single contact record through a web form. On the first request, the page fills its
' controls from the record named by the MainKey request value. If no key is given, it uses a blank
' object whose ValidFlag is 1. It then applies permission and key-locking checks. A save copies
' the controls back into the shared oMT object and writes it. For a contact of type 1, a
' successful save also copies the name, work phone, fax and e-mail onto the MTObject row that owns
' it. Failures are reported through m_strErrorMsg, not thrown.
Imports CalvoBex
Imports AWSvcMain
Imports System.Web.UI


Partial Public Class MTContactor
    Inherits WelraVio.SysPageBase
    ''实体对象
    Public oMT As MTContact

    ''面整类型
    Public lMaintainType As SysConst.MaintainTypeConstants

    ''联系人类型
    Private lInnerContactType As Integer
    ''' <summary>
    ''' The entity is created here so it exists before any page event uses it. Page_Load has no
    ''' Handles clause, so this AddHandler is the only thing that makes it run.
    ''' </summary>
    Public Sub New()
        ''实体类
        oMT = New MTContact
        AddHandler Load, AddressOf Page_Load
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The service must be attached before LoadFromDB is called, both here and in DoSave.
        oMT.SetService(G_objService)
        Dim strKey As String = G_objService.SB_MyTrim(Request("MainKey"))
        ' MTType is read on every request, postbacks included, because DoSave passes it on again
        ' after a new record is saved.
        lMaintainType = CType(CInt(G_objService.SB_MyVal(Request("MTType"))), SysConst.MaintainTypeConstants)
        ' On a postback the controls already hold the user's edits, so nothing is reloaded;
        ' reloading would overwrite them before the save handler runs.
        If Not IsPostBack Then
            If strKey.Length > 0 Then
                ' If the load fails, the controls keep their designer defaults and only the error
                ' message is set.
                If oMT.LoadFromDB(strKey) Then ShowFrObj() Else m_strErrorMsg = "Load Data Error!" & oMT.ErrorMessage
            Else
                oMT.ValidFlag = 1
                ShowFrObj()
            End If
            ' The checks run after the object is loaded or created, because key locking depends on
            ' oMT.ObjStatus.
            PrvCheck()
        End If
    End Sub

#Region "Windows 窗体设计器生成的代码"

    ''' <summary>
    ''' These WithEvents fields are the controls that ShowFrObj and SaveToObj move data between.
    ''' </summary>
    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents txtContactNo As WelraVio.CustomControls.CtlText
    Protected WithEvents txtRemberCode As WelraVio.CustomControls.CtlText
    Protected WithEvents ctValidFlag As WelraVio.CustomControls.CtlConst
    Protected WithEvents txtContactNameC As WelraVio.CustomControls.CtlText
    Protected WithEvents txtContactNameE As WelraVio.CustomControls.CtlText
    Protected WithEvents mtObjectNo As WelraVio.CustomControls.CtlMT
    Protected WithEvents txtWorkTel1 As WelraVio.CustomControls.CtlText
    Protected WithEvents txtFaxCode1 As WelraVio.CustomControls.CtlText
    Protected WithEvents txtMobile As WelraVio.CustomControls.CtlText
    Protected WithEvents txtEMail As WelraVio.CustomControls.CtlText
    Protected WithEvents txtCaller As WelraVio.CustomControls.CtlText
    Protected WithEvents txtICQ As WelraVio.CustomControls.CtlText
    Protected WithEvents txtDepartment As WelraVio.CustomControls.CtlText
    Protected WithEvents txtPosition As WelraVio.CustomControls.CtlText
    Protected WithEvents ctContactType As WelraVio.CustomControls.CtlConst
    Protected WithEvents ctSexType As WelraVio.CustomControls.CtlConst
    Protected WithEvents dtBirthDay As WelraVio.CustomControls.CtlDate
    Protected WithEvents txtHomeTel As WelraVio.CustomControls.CtlText
    Protected WithEvents ctBusinessType As WelraVio.CustomControls.CtlConst
    Protected WithEvents ctRoleType As WelraVio.CustomControls.CtlConst
    Protected WithEvents mtInnerEmployeeNo As WelraVio.CustomControls.CtlMT
    Protected WithEvents txtAddress As WelraVio.CustomControls.CtlText
    Protected WithEvents txtZipCode As WelraVio.CustomControls.CtlText
    Protected WithEvents txtNote As WelraVio.CustomControls.CtlText
    Protected WithEvents txtWorkTel1Branch As WelraVio.CustomControls.CtlText
    Protected WithEvents txtHomePage As WelraVio.CustomControls.CtlText
    Protected WithEvents txtWorkTel2 As WelraVio.CustomControls.CtlText
    Protected WithEvents txtWorkTel2Branch As WelraVio.CustomControls.CtlText
    Protected WithEvents txtFaxCode2 As WelraVio.CustomControls.CtlText
    Protected WithEvents txtZoneCode As WelraVio.CustomControls.CtlText
    Protected WithEvents txtCountryCode As WelraVio.CustomControls.CtlText
    Protected WithEvents nmSubLevel As WelraVio.CustomControls.CtlNumber
    Protected WithEvents txtFatherNo As WelraVio.CustomControls.CtlText
    Protected WithEvents BtnSave1 As WelraVio.CustomControls.CtlButton
    Protected WithEvents BtnBack As WelraVio.CustomControls.CtlButton
    Protected WithEvents BtnSave As System.Web.UI.HtmlControls.HtmlInputButton

    '注意: 以下占位符声明是 Web 窗体设计器所必需的。
    Private designerPlaceholderDeclaration As System.Object

    '该调用是 ASP.NET Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '此调用是 Web 窗体设计器所必需的。
        InitializeComponent()

    End Sub

#End Region

    ''' <summary>
    ''' 保存
    ''' </summary>
    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        ' The Boolean result of DoSave is not used; errors reach the user through m_strErrorMsg.
        DoSave()
    End Sub


    Private Function DoSave() As Boolean
        ' A non-empty MainKey means an existing record is being edited; an empty one means a new
        ' record.
        Dim sKey As String = G_objService.SB_MyTrim(Request("MainKey"))
        Dim Object_No As String
        If sKey.Length() > 0 Then
            ' The stored record is reloaded before the form values are applied, so any properties
            ' that SaveToObj never sets keep their stored values.
            If oMT.LoadFromDB(sKey) = True Then
                Call SaveToObj()
                If oMT.SaveToDB = True Then
                    Call UpdateMainObject()
                Else
                    m_strErrorMsg = "Save Data Error!" & oMT.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oMT.ErrorMessage & "Key=" & Convert.ToString(sKey)
            End If
        Else
            ' New records take their owning object number and inner contact type from the request,
            ' not from the form.
            Object_No = G_objService.SB_MyTrim(Request("ObjNo"))
            lInnerContactType = CInt(G_objService.SB_MyVal(Request("InnerContactType")))
            oMT.InnerContactType = lInnerContactType
            ' SaveToObj then replaces ObjectNo with the value of mtObjectNo, so the form value
            ' wins whenever the two differ.
            oMT.ObjectNo = Object_No
            Call SaveToObj()
            ' A blank ContactNo is filled from the service's next-index call on the MTContact
            ' ContactNo column. A number the user typed is kept as it is.
            If oMT.ContactNo.Length() = 0 Then
                oMT.ContactNo = G_objService.SB_GetNextIndex("MTContact", "ContactNo", "", "0001")
            End If
            If oMT.SaveToDB = True Then
                Call UpdateMainObject()
                ' Only a new record goes through the base page's after-save handling, which
                ' receives the new ContactNo and the MTType query fragment.
                Call PageAfterSaveInit(oMT.ContactNo, "&MTType=" & CInt(lMaintainType).ToString(), 1)
            Else
                m_strErrorMsg = "Save Data Error!" & oMT.ErrorMessage
            End If
        End If
    End Function


    ''' <summary>
    ''' 信息显示
    ''' </summary>
    Private Sub ShowFrObj()
        '基本信息
        txtContactNo.Value = oMT.ContactNo
        ' Each assignment here has a matching line in SaveToObj. A field added to only one of them
        ' is either never shown or never saved.
        txtContactNameC.Value = oMT.ContactNameC
        txtContactNameE.Value = oMT.ContactNameE
        txtRemberCode.Value = oMT.RemberCode
        ctValidFlag.Value = oMT.ValidFlag
        txtNote.Value = oMT.Note
        nmSubLevel.Value = oMT.SubLevel
        ctContactType.Value = oMT.ContactType
        txtFatherNo.Value = oMT.FatherNo
        mtObjectNo.Value = oMT.ObjectNo
        txtEMail.Value = oMT.EMail
        txtMobile.Value = oMT.Mobile
        ctSexType.Value = oMT.SexType
        txtCaller.Value = oMT.Caller
        dtBirthDay.Value = oMT.BirthDay
        txtICQ.Value = oMT.ICQ
        txtHomePage.Value = oMT.HomePage
        txtCountryCode.Value = oMT.CountryCode
        txtZoneCode.Value = oMT.ZoneCode
        txtFaxCode1.Value = oMT.FaxCode1
        txtFaxCode2.Value = oMT.FaxCode2
        txtHomeTel.Value = oMT.HomeTel
        txtWorkTel1.Value = oMT.WorkTel1
        txtWorkTel1Branch.Value = oMT.WorkTel1Branch
        txtWorkTel2.Value = oMT.WorkTel2
        txtWorkTel2Branch.Value = oMT.WorkTel2Branch
        txtZipCode.Value = oMT.ZipCode
        txtAddress.Value = oMT.Address
        txtPosition.Value = oMT.Position
        txtDepartment.Value = oMT.Department
        ctBusinessType.Value = oMT.BusinessType
        ctRoleType.Value = oMT.RoleType
        mtInnerEmployeeNo.Value = oMT.InnerEmployeeNo
    End Sub

    ''' <summary>
    ''' 保存
    ''' </summary>
    Private Sub SaveToObj()
        '基本信息
        oMT.ContactNo = txtContactNo.Value
        ' ContactNo is overwritten from the text box even for existing records. The value
        ' therefore depends on what the page rendered, which PrvCheck may have locked.
        oMT.ContactNameC = txtContactNameC.Value
        oMT.ContactNameE = txtContactNameE.Value
        oMT.RemberCode = txtRemberCode.Value
        oMT.ValidFlag = ctValidFlag.Value
        oMT.Note = txtNote.Value
        ' SubLevel is the only value converted explicitly, with CInt, before it is assigned.
        oMT.SubLevel = CInt(nmSubLevel.Value)
        oMT.ContactType = ctContactType.Value
        oMT.FatherNo = txtFatherNo.Value
        oMT.ObjectNo = mtObjectNo.Value
        oMT.EMail = txtEMail.Value
        oMT.Mobile = txtMobile.Value
        oMT.SexType = ctSexType.Value
        oMT.Caller = txtCaller.Value
        oMT.BirthDay = dtBirthDay.Value
        oMT.ICQ = txtICQ.Value
        oMT.HomePage = txtHomePage.Value
        oMT.CountryCode = txtCountryCode.Value
        oMT.ZoneCode = txtZoneCode.Value
        oMT.FaxCode1 = txtFaxCode1.Value
        oMT.FaxCode2 = txtFaxCode2.Value
        oMT.HomeTel = txtHomeTel.Value
        oMT.WorkTel1 = txtWorkTel1.Value
        oMT.WorkTel1Branch = txtWorkTel1Branch.Value
        oMT.WorkTel2 = txtWorkTel2.Value
        oMT.WorkTel2Branch = txtWorkTel2Branch.Value
        oMT.ZipCode = txtZipCode.Value
        oMT.Address = txtAddress.Value
        oMT.Position = txtPosition.Value
        oMT.Department = txtDepartment.Value
        oMT.BusinessType = ctBusinessType.Value
        oMT.RoleType = ctRoleType.Value
        oMT.InnerEmployeeNo = mtInnerEmployeeNo.Value
    End Sub

    Private Sub UpdateMainObject()
        ' Only contact type 1 is copied onto its owning object. Other types save without touching
        ' MTObject.
        If oMT.ContactType = 1 Then
            Dim sKey As String = oMT.ContactNo

            ' The join on ObjectNo, filtered by ContactNo, limits the update to the MTObject row
            ' owning this contact. The values come from the controls, not from oMT, with single
            ' quotes doubled.
            G_objService.DB_ExecUpdateSQL("Update MTObject set LinkMan1='" & Replace(txtContactNameC.Value, "'", "''") & "',Tel1='" & Replace(txtWorkTel1.Value, "'", "''") _
                                         & "',Fax1='" & Replace(txtFaxCode1.Value, "'", "''") & "',EMail1='" & Replace(txtEMail.Value, "'", "''") & "' From MTObject,MTContact where MTObject.ObjectNo=MTContact.ObjectNo And MTContact.ContactNo='" & Replace(sKey, "'", "''") & "'", False)
        End If

    End Sub


    ''' <summary>
    ''' 检查权限相关内容
    ''' </summary>

    Private Sub PrvCheck()
        '权限控制
        Call PageChkPrvObject(1416, oMT)
        ' Both checks use the same code 1416: first the object-level check with oMT, then the
        ' form-level one.
        Call PageChkPrvForm(1416)


        '锁定主键
        If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(251)) <= 0 And oMT.ObjStatus <> SysConst.SysObjStatusConstants.AddNew Then
            ' An existing record's key box is locked when system value 251 is zero or less. A new
            ' record's key stays editable, and so does every key when that value is positive.
            Call PageLockCtrl(txtContactNo)
        End If
    End Sub
End Class
