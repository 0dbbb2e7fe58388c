Public Class WMSMTPrcDetailRec : Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' One instance per request, filled either from the database or from the controls, then shown
    ''' or saved.
    ''' </summary>
    Public oWMSMTPrcDetail As New Fennoza.AWWMSMain.WMSMTPrcDetail

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        oWMSMTPrcDetail.SetService(G_objService)
        If Not IsPostBack Then
            ' A positive key means editing an existing record; otherwise the form shows the values
            ' of a freshly constructed object.
            If m_lKeyID > 0 Then
                If oWMSMTPrcDetail.LoadFromDB(m_lKeyID) Then
                    ShowFrObj()
                Else
                    ' On failure the message is kept in m_strErrorMsg and also written straight
                    ' into the response.
                    m_strErrorMsg = "Load Data Error!" & oWMSMTPrcDetail.ErrorMessage
                    Response.Write(oWMSMTPrcDetail.ErrorMessage)
                End If
            Else
                ShowFrObj()
            End If
        Else
        End If


        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)

        ' m_lInputChkIdx must be set before PrvCheck runs, and the rights check repeats on every
        ' request, postbacks included.
        m_lInputChkIdx = 45901
        PrvCheck()


    End Sub
    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        Dim bRet As Boolean
        If m_lKeyID > 0 Then
            ' The edit path reloads the record first, so SaveToObj overwrites only the six form
            ' fields and every other property keeps its stored value.
            bRet = oWMSMTPrcDetail.LoadFromDB(m_lKeyID)
            If bRet Then
                SaveToObj()
                bRet = oWMSMTPrcDetail.SaveToDB()
                If bRet Then
                    ' After a successful update the view state marks the object as read.
                    ViewState("VS_ObjStatus") = CalvoBex.SysConst.SysObjStatusConstants.SysObjstatusRead
                Else
                    m_strErrorMsg = "objStatus=" + Convert.ToString(oWMSMTPrcDetail.ObjStatus) + "Save Data Error!" & oWMSMTPrcDetail.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oWMSMTPrcDetail.ErrorMessage & "Key=" & m_lKeyID
            End If
        Else
            ' A new record takes its parent process ID from the FatherID request value, converted
            ' by SB_MyVal and then CInt.
            oWMSMTPrcDetail.WMSProcessID = CInt(G_objService.SB_MyVal(Request("FatherID")))
            SaveToObj()
            bRet = oWMSMTPrcDetail.SaveToDB()
            If bRet Then
                ' After the insert, the record's WMSPrcDetailID is passed as text to
                ' PageAfterSaveInit.
                PageAfterSaveInit(CStr(oWMSMTPrcDetail.WMSPrcDetailID), "", 0)
            Else
                m_strErrorMsg = "Save Data Error!" & oWMSMTPrcDetail.ErrorMessage
            End If
        End If


    End Sub
    Private Sub ShowFrObj()
        ' Mirror of SaveToObj: a field added to one must be added to the other.
        With oWMSMTPrcDetail
            ctPrcInnerType.Value = .PrcInnerType
            ctPrcDetailType.Value = .PrcDetailType
            mtSubCargoNo.Value = .SubCargoNo
            mtSubPackageID.Value = .SubPackageID
            ' SubCargoQty is converted to Double for the number control, and SaveToObj converts it
            ' back with CDec.
            nmSubCargoQty.Value = CDbl(.SubCargoQty)

            txtPrcDetailNote.Value = .PrcDetailNote
        End With
    End Sub
    Private Sub SaveToObj()
        With oWMSMTPrcDetail
            .PrcInnerType = ctPrcInnerType.Value
            .PrcDetailType = ctPrcDetailType.Value
            .SubCargoNo = mtSubCargoNo.Value
            .SubPackageID = mtSubPackageID.Value
            .SubCargoQty = CDec(nmSubCargoQty.Value)

            .PrcDetailNote = txtPrcDetailNote.Value
        End With
    End Sub
    Private Sub PrvCheck()
        ' The object-level check runs first, then the form-level check, both with 0 as the first
        ' argument.
        PageChkPrvObject(0, oWMSMTPrcDetail)
        PageChkPrvForm(0)
    End Sub

End Class
