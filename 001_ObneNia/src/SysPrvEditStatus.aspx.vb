Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Imports CalvoBex
Imports CalvoBex.SysConst
Imports WelraVio
Imports Fennoza.AWSysPrevlige

Public Class SysPrvEditStatus
    Inherits SysPageBase

    ''' <summary>
    ''' Shared by the load, save and privilege-check steps. It is created anew on every request, so
    ''' the save handler reloads the record before applying form values.
    ''' </summary>
    Public oSysPrvStatusDetail As New SysPrvStatusDetail

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Attached on every request, before any LoadFromDB or SaveToDB call here or in the save
        ' handler.
        oSysPrvStatusDetail.SetService(G_objService)

        If Page.IsPostBack = False Then

            ' A key above zero means an existing rule is shown. Otherwise the controls take the
            ' values of the empty, unloaded detail object.
            If m_lKeyID > 0 Then

                If oSysPrvStatusDetail.LoadFromDB(m_lKeyID) = True Then

                    Call ShowFrObj()

                Else

                    m_strErrorMsg = "Load Data Error!" & oSysPrvStatusDetail.ErrorMessage
                    ' On a failed load, the error text goes into the page error message with a
                    ' prefix and is also written raw into the response.
                    Response.Write(oSysPrvStatusDetail.ErrorMessage)
                End If



            Else
                Call ShowFrObj()
            End If
        Else


        End If

        BtnBack.ClickFunction = "javascript:close();"
        ' Runs on every request, including postbacks, after the object has been loaded or left
        ' empty.
        PrvCheck()

    End Sub


    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick

        If m_lKeyID > 0 Then
            ' The stored record is read first and then overwritten by the form, so only operator
            ' type and value change when it is saved back.
            If oSysPrvStatusDetail.LoadFromDB(m_lKeyID) = True Then

                Call SaveToObj()

                If oSysPrvStatusDetail.SaveToDB() = True Then
                    ViewState("VS_ObjStatus") = SysObjStatusConstants.SysObjStatusLoad
                Else
                    m_strErrorMsg = "objStatus=" & Convert.ToString(oSysPrvStatusDetail.ObjStatus) & "Save Data Error!" & oSysPrvStatusDetail.ErrorMessage
                End If

            Else
                m_strErrorMsg = "Save Data But Load Error!" & oSysPrvStatusDetail.ErrorMessage & "Key=" & m_lKeyID
            End If
        Else

            Call SaveToObj()
            ' With no key the object is new. After a successful save, its new PrvStatusDetailID is
            ' passed to PageAfterSaveInit.
            If oSysPrvStatusDetail.SaveToDB() = True Then

                Call PageAfterSaveInit(CStr(oSysPrvStatusDetail.PrvStatusDetailID), "", 0)

            Else
                m_strErrorMsg = "Save Data Error!" & oSysPrvStatusDetail.ErrorMessage

            End If

        End If

    End Sub

    Private Sub ShowFrObj()

        ctOperatorType.Value = oSysPrvStatusDetail.OperatorType
        txtMyValue.Value = oSysPrvStatusDetail.MyValue

    End Sub

    ''' <summary>
    ''' Copies only operator type and value. txtDescription is neither read nor written by this
    ''' page's code.
    ''' </summary>
    Private Sub SaveToObj()

        oSysPrvStatusDetail.OperatorType = ctOperatorType.Value
        oSysPrvStatusDetail.MyValue = txtMyValue.Value


    End Sub

    Private Sub PrvCheck()

        Call PageChkPrvObject(0, oSysPrvStatusDetail)


    End Sub
End Class
