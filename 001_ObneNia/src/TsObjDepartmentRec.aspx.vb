' Code-behind for a page that edits a department's number and four accounting codes. m_lKeyID
' decides the mode: a positive key loads the stored department, while zero shows a blank one. When
' the page is saved, the stored record is reloaded, the five control values are laid over it and
' it is saved; the window then closes. A failed save leaves an error message instead.
Imports System
Imports System.Web
Imports System.Web.UI
Imports CalvoBex
Imports CalvoBex.SysConst
Imports WelraVio
Imports WelraVio.CustomControls
Imports LanleTec

Partial Class TsObjDepartmentRec
    Inherits WelraVio.SysPageBase
    Protected oTsDep As New DorneZo.TsObjDepartment
    Dim strObjNo As String = ""

    Public Sub New()
        ' Page_Load has no Handles clause, so this is its only wiring; adding Handles Me.Load as
        ' well would run it twice.
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    ''' <summary>
    ''' Binds oTsDep to the service; the first request shows the stored record (MainKey) or the blank new one.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Binding on every request matters because the save click handler runs after Load and uses
        ' the same service.
        oTsDep.SetService(G_objService)
        If Not IsPostBack Then
            If m_lKeyID > 0 Then
                If oTsDep.LoadFromDB(m_lKeyID) Then
                    Call ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" & oTsDep.ErrorMessage
                End If
            Else
                Call ShowFrObj()
            End If
        End If
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
        Call PrvCheck()
    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick

        Dim bRet As Boolean
        'Load
        If m_lKeyID > 0 Then

            ' Reloading before SaveToObj keeps stored values for any property the form does not
            ' show.
            bRet = oTsDep.LoadFromDB(m_lKeyID)
            If bRet Then
                Call SaveToObj()
                bRet = oTsDep.SaveToDB()
                If bRet Then

                    ' The edit status is written to ViewState only after a successful update.
                    Me.ViewState("VS_ObjStatus") = SysConst.SysObjStatusConstants.SysObjStatusEdit
                    Response.Write("<script>window.close();</script>")

                Else
                    ' The error text includes the object's status to show which save path failed.
                    m_strErrorMsg = "objStatus=" & Convert.ToString(oTsDep.ObjStatus) & "Save Data Error!" & oTsDep.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oTsDep.ErrorMessage & "Key=" & m_lKeyID
            End If

        Else
            Call SaveToObj()

            bRet = oTsDep.SaveToDB

            If bRet Then
                Response.Write("<script>window.close();</script>")
            Else
                m_strErrorMsg = "Save Data Error!" & oTsDep.ErrorMessage
            End If
        End If

    End Sub

    Private Sub ShowFrObj()
        mtDepartmentNo.Value = oTsDep.DepartmentNo
        txtAPU8Code.Value = oTsDep.APU8Code
        txtARU8Code.Value = oTsDep.ARU8Code
        txtT3CostItemCode.Value = oTsDep.T3CostItemCode
        txtT3InItiemCode.Value = oTsDep.T3InItiemCode
   
    End Sub

    Private Sub SaveToObj()
        oTsDep.DepartmentNo = mtDepartmentNo.Value
        oTsDep.APU8Code = txtAPU8Code.Value
        oTsDep.ARU8Code = txtARU8Code.Value
        oTsDep.T3CostItemCode = txtT3CostItemCode.Value
        oTsDep.T3InItiemCode = txtT3InItiemCode.Value


    End Sub
    Private Sub PrvCheck()
        ' Both privilege checks use the same number, for the object and for the form.
        Call PageChkPrvObject(0, oTsDep)
        Call PageChkPrvForm(0)
    End Sub
End Class
