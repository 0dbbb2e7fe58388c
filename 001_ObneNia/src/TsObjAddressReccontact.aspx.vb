' Code-behind for a page that edits one address contact record. On the first request Page_Load
' reads MainKey and OBLID from the request. A positive key loads the stored contact into the form
' through ShowFrObj; otherwise the form shows a blank contact with a creation date and making
' person filled in. The save button runs DoSave, which copies the controls back into the object
' through SaveToObj and saves it. For a new contact, DoSave also copies the contact's ID, phone
' and mobile onto the parent TsObjAddress row.
Imports System
Imports System.Web
Imports System.Web.UI
Imports CalvoBex
Imports CalvoBex.SysConst
Imports WelraVio
Imports WelraVio.CustomControls
Imports System.Runtime.CompilerServices
Imports AWSysMonthGrp
Imports System.Web.UI.WebControls
Imports Fennoza.AWTruckMain
Imports AWTruckBase


Partial Class TsObjAddressReccontact
    Inherits WelraVio.SysPageBase
#Region "Define"
    ''' <summary>
    ''' Created fresh with each page instance, so on a postback it holds no loaded data until DoSave
    ''' reloads it.
    ''' </summary>
    Public  oTsObjAddressContact As New TsObjAddressContact

#End Region
#Region "Define"
    Public lFormType As Integer
    Public lTsObjAddressID As Integer
    Private lKey As Integer

#End Region
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Both values are read on every request, postbacks included; a key above zero means an
        ' existing contact is being edited.
        lTsObjAddressID = G_objService.SB_MyVal(Request("OBLID"))
        lKey = G_objService.SB_MyVal(Request("MainKey"))
        Dim objeStatus As SysConst.SysObjStatusConstants
        objeStatus = SysObjStatusConstants.SysObjStatusNone

        If Not IsPostBack Then

            If lKey > 0 Then
                oTsObjAddressContact.SetService(CType(G_objService, SysServer))

                If oTsObjAddressContact.LoadFromDB(lKey) Then
                    objeStatus = SysConst.SysObjStatusConstants.SysObjStatusEdit

                    ' The edit status is stored in ViewState only when the load succeeds, so a new
                    ' contact never gets this entry.
                    Me.ViewState("VS_ObjStatus") = objeStatus
                    Call ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" & oTsObjAddressContact.ErrorMessage
                    ' A failed load both sets the page error text and writes the raw error into
                    ' the response.
                    Response.Write(oTsObjAddressContact.ErrorMessage)
                End If

            Else

                ' Defaults for a new contact are set on the object before ShowFrObj, so they reach
                ' the form the same way loaded values do.
                oTsObjAddressContact.MakingDate = Now()
                oTsObjAddressContact.MakingPersonNo = G_objService.LG_GetParaStr(101)
                Call ShowFrObj()
            End If

        End If

        m_lInputChkIdx = 10

        mtContactNo.SelPara = "ContactNo"

        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)

        ' The privilege check runs on every request, after the form and button captions are set.
        Call PrvCheck()
    End Sub
    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        Call DoSave()
    End Sub

    Private Function DoSave() As Boolean
        ' The fields do not survive between requests, so the keys are read again and the service
        ' is bound before any load or save.
        lKey = G_objService.SB_MyVal(Request("MainKey"))
        lTsObjAddressID = G_objService.SB_MyVal(Request("OBLID"))
        oTsObjAddressContact.SetService(CType(G_objService, SysServer))
        If lKey > 0 Then

            ' The stored record is reloaded first, so SaveToObj overwrites only the ten form
            ' fields, and the edit status tells SaveToDB to update rather than insert.
            If oTsObjAddressContact.LoadFromDB(lKey) Then
                Call SaveToObj()
                oTsObjAddressContact.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusEdit
                If oTsObjAddressContact.SaveToDB Then
                    Response.Write("<script>alert('Save Successfully!'); G_DialogClose();</script>")
                Else
                    m_strErrorMsg = "Save Data Error!" & oTsObjAddressContact.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Load Data Error!" & oTsObjAddressContact.ErrorMessage
            End If
        Else
            Call SaveToObj()
            ' The new contact is tied to a parent address only when OBLID is positive.
            If lTsObjAddressID > 0 Then
                oTsObjAddressContact.TsObjAddressID = lTsObjAddressID
            End If

            If oTsObjAddressContact.SaveToDB Then

                ' After the insert, the parent address row gets the new contact's ID, phone and
                ' mobile; single quotes are doubled, so O'Neil is stored as O''Neil.
                Dim strSQL As String = ""
                strSQL = ""
                strSQL += vbCrLf & "Update "
                strSQL += vbCrLf & vbTab & "TsObjAddress"
                strSQL += vbCrLf & "set "
                strSQL += vbCrLf & vbTab & "AddressContact='" & oTsObjAddressContact.TsObjAddressContactID & "'"
                strSQL += vbCrLf & vbTab & ",AddressTel='" & Replace(oTsObjAddressContact.ContactTel, "'", "''") & "'"
                strSQL += vbCrLf & vbTab & ",AddressMobile='" & Replace(oTsObjAddressContact.ContactMobile, "'", "''") & "'"
                strSQL += vbCrLf & "Where "
                strSQL += vbCrLf & vbTab & "ObjAddressID=" & lTsObjAddressID

                G_objService.DB_ExecUpdateSQL(strSQL, False)

                Response.Write("<script>alert('Save Successfully!'); G_DialogClose();</script>")

            Else
                m_strErrorMsg = "Save Data Error!" & oTsObjAddressContact.ErrorMessage
            End If


        End If

    End Function

    ''' <summary>
    ''' Copies ten object properties into the same controls that SaveToObj reads, so a new field has
    ''' to be added to both methods.
    ''' </summary>
    Private Sub ShowFrObj()
        mtContactNo.Value = oTsObjAddressContact.ContactNo
        txtContactName.Value = oTsObjAddressContact.ContactName
        txtContactTel.Value = oTsObjAddressContact.ContactTel
        txtContactMail.Value = oTsObjAddressContact.ContactMail
        txtContactMobile.Value = oTsObjAddressContact.ContactMobile
        conContactType.Value = oTsObjAddressContact.ContactType
        dtMakingDate.Value = oTsObjAddressContact.MakingDate
        mtMakingPersonNo.Value = oTsObjAddressContact.MakingPersonNo
        conValidFlag.Value = oTsObjAddressContact.ValidFlag
        conDeleteFlag.Value = oTsObjAddressContact.DeleteFlag
    End Sub

    Private Sub SaveToObj()

        oTsObjAddressContact.ContactNo = mtContactNo.Value
        oTsObjAddressContact.ContactName = txtContactName.Value
        oTsObjAddressContact.ContactTel = txtContactTel.Value
        oTsObjAddressContact.ContactMail = txtContactMail.Value
        oTsObjAddressContact.ContactMobile = txtContactMobile.Value
        oTsObjAddressContact.ContactType = conContactType.Value
        oTsObjAddressContact.MakingDate = dtMakingDate.Value
        oTsObjAddressContact.MakingPersonNo = mtMakingPersonNo.Value
        oTsObjAddressContact.ValidFlag = conValidFlag.Value
        oTsObjAddressContact.DeleteFlag = conDeleteFlag.Value

    End Sub
    Private Sub PrvCheck()
        Call PageChkPrvObject(1011602, oTsObjAddressContact)
        Call PageChkPrvForm(1011602)
    End Sub
End Class
