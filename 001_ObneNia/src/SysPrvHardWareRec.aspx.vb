Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Imports CalvoBex
Imports CalvoBex.SysConst
Imports WelraVio
Imports Fennoza.AWSysPrevlige

Public Class SysPrvHardWareRec
    Inherits SysPageBase

    ''' <summary>
    ''' Created anew on every request. Its service is set again before each load or save.
    ''' </summary>
    Public oHW As New SysPrvHardWare

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim lKey As Int32
        Dim objStatus As CalvoBex.SysConst.SysObjStatusConstants = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusInit


        If Page.IsPostBack = False Then
            ' The request value MainKey is converted through SB_MyVal. A non-positive result is
            ' stored in ViewState as -1, so later postbacks know no record was loaded.
            lKey = CInt(G_objService.SB_MyVal(Request("MainKey")))
            If lKey > 0 Then
                ViewState("VS_IDKey") = lKey
            Else
                ViewState("VS_IDKey") = -1
            End If

            If lKey > 0 Then

                oHW.SetService(G_objService)
                ' Status becomes Load only after a successful load. That ViewState entry is what
                ' DoSave later checks to decide whether anything is written.
                If oHW.LoadFromDB(lKey) = True Then
                    objStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusLoad

                    ViewState("VS_ObjStatus") = objStatus
                    Call ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" & oHW.ErrorMessage
                    Response.Write(oHW.ErrorMessage)
                End If


            Else
                ' With no key, the controls take the values of the unloaded object.
                Call ShowFrObj()
            End If
        Else


        End If

        ' Caption and tooltip are looked up by field-caption id on every request, first view and
        ' postback alike.
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)

        ' Non-administrators have the form locked on every request, after the values have been
        ' shown.
        If G_IsSysAdmin(G_objService) = False Then
            Call PageLockForm()
        End If

    End Sub


    Private Function DoSave() As Boolean

        Dim objStatus As SysObjStatusConstants
        Dim lKey As Int32

        DoSave = False
        ' The status kept in ViewState picks the path. Only Load leads to a save; Init and any
        ' other status go straight to the redisplay below.
        objStatus = G_GetFormObjStatus(ViewState("VS_ObjStatus"))

        oHW.SetService(G_objService)

        Select Case objStatus
            Case SysObjStatusConstants.SysObjStatusInit

            Case SysObjStatusConstants.SysObjStatusLoad
                ' The key is read back from ViewState rather than from the request, so it is the
                ' one stored on first view, or -1.
                lKey = G_GetFormIDKeyInt(ViewState("VS_IDKey"))
                ' Reloading before applying the form means the save writes the stored record with
                ' only the seven form fields replaced.
                If oHW.LoadFromDB(lKey) = True Then

                    Call SaveToObj()

                    If oHW.SaveToDB() = True Then

                        ViewState("VS_ObjStatus") = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusLoad
                    Else
                        m_strErrorMsg = "objStatus=" & Convert.ToString(oHW.ObjStatus) & "Save Data Error!" & oHW.ErrorMessage
                    End If

                Else
                    m_strErrorMsg = "Save Data But Load Error!" & oHW.ErrorMessage & "Key=" & Convert.ToString(lKey)
                End If
            Case Else

        End Select


        ' Runs on every path, so the controls show the object's current values whether or not a
        ' save happened.
        Call ShowFrObj()

    End Function

    Private Sub ShowFrObj()

        mtHWPersonNo.Value = oHW.HWPersonNo
        txtHardWareCode.Value = oHW.HardWareCode
        ctValidFlag.Value = oHW.ValidFlag
        ctCertFlag.Value = oHW.CertFlag
        ctHardWareType.Value = oHW.HardWareType
        dtMakingDate.Value = oHW.MakingDate
        txtHardWareNote.Value = oHW.HardWareNote

    End Sub

    ''' <summary>
    ''' Mirror of ShowFrObj: both must cover the same seven fields, or a field would be shown but
    ''' not saved, or the reverse.
    ''' </summary>
    Private Sub SaveToObj()

        oHW.HWPersonNo = mtHWPersonNo.Value
        oHW.HardWareCode = txtHardWareCode.Value
        oHW.ValidFlag = ctValidFlag.Value
        oHW.CertFlag = ctCertFlag.Value
        oHW.HardWareType = ctHardWareType.Value
        oHW.MakingDate = dtMakingDate.Value
        oHW.HardWareNote = txtHardWareNote.Value

    End Sub



    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick

        ' The return value is discarded; failures reach the page only through m_strErrorMsg.
        DoSave()
    End Sub
End Class
