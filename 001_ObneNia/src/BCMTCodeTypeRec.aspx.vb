Imports CalvoBex.SysConst

Partial Class BCMTCodeTypeRec
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Created fresh for each request, so the save handler reloads the stored record before
    ''' applying form values instead of relying on what Page_Load showed.
    ''' </summary>
    Public oBCMTCodeType As New Fennoza.AWWMSMain.BCMTCodeType
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The service has to be attached before any load or save, and this runs on postbacks too
        ' because the object is new on every request.
        oBCMTCodeType.SetService(G_objService)
        If Not IsPostBack Then
            ' A positive key edits an existing record; zero or less starts a new one, and the form
            ' is filled from the fresh object's values.
            If m_lKeyID > 0 Then
                If oBCMTCodeType.LoadFromDB(m_lKeyID) Then
                    Call ShowFrObj()
                Else
                    ' On a failed load the message is kept in m_strErrorMsg and also written
                    ' straight into the response, and the form is not filled.
                    m_strErrorMsg = "Load Data Error!" & oBCMTCodeType.ErrorMessage
                    Response.Write(oBCMTCodeType.ErrorMessage)
                End If
            Else
                ShowFrObj()
            End If
        End If
        ' Tab setup runs on every request and passes the current key as the tab's first parameter.
        CtlTabExt1.FormPageIndex = -1
        CtlTabExt1.TabPara(0) = m_lKeyID
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
        m_lInputChkIdx = 45872
        Call PrvCheck()
    End Sub
    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        If m_lKeyID > 0 Then
            ' The existing record is reloaded so SaveToDB works from the stored state with only
            ' the form fields overwritten; on success the view state marks the object as loaded.
            If oBCMTCodeType.LoadFromDB(m_lKeyID) Then
                Call SaveToObj()
                If oBCMTCodeType.SaveToDB() Then
                    Me.ViewState("VS_ObjStatus") = SysObjStatusConstants.OS_Loaded
                Else
                    m_strErrorMsg = "objStatus=" & Convert.ToString(oBCMTCodeType.ObjStatus) & "Save Data Error!" & oBCMTCodeType.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oBCMTCodeType.ErrorMessage & "Key=" & m_lKeyID
            End If
        Else
            Call SaveToObj()
            ' A new record is always saved as valid, whatever the flag control held.
            oBCMTCodeType.ValidFlag = 1
            If oBCMTCodeType.SaveToDB() Then
                ' After the first save the page is reinitialised with the newly assigned
                ' CodeTypeID as its key.
                Call PageAfterSaveInit(oBCMTCodeType.CodeTypeID, "", 0)
            Else
                m_strErrorMsg = "Save Data Error!" & oBCMTCodeType.ErrorMessage
            End If
        End If
    End Sub
    ''' <summary>
    ''' SaveToObj mirrors this field for field, so a field added here but not there is shown but
    ''' never saved.
    ''' </summary>
    Private Sub ShowFrObj()
        txtRemberCode.Value = oBCMTCodeType.RemberCode
        ctValidFlag.Value = oBCMTCodeType.ValidFlag
        txtCodeNameC.Value = oBCMTCodeType.CodeNameC
        txtCodeNameE.Value = oBCMTCodeType.CodeNameE
        txtCodeVersion.Value = oBCMTCodeType.CodeVersion
        txtCodeIndex.Value = oBCMTCodeType.CodeIndex
        nmCodeCount.Value = oBCMTCodeType.CodeCount
        txtCodeBegin.Value = oBCMTCodeType.CodeBegin
        txtCodeDescribe.Value = oBCMTCodeType.CodeDescribe
        txtCodeNote.Value = oBCMTCodeType.CodeNote
        txtCodeValue.Value = oBCMTCodeType.CodeValue
        ctCodeType.Value = oBCMTCodeType.CodeType

        txtBelongIdx.Value = oBCMTCodeType.BelongIdx
        txtBelongVel.Value = oBCMTCodeType.BelongVal
    End Sub

    Private Sub SaveToObj()
        oBCMTCodeType.RemberCode = txtRemberCode.Value
        oBCMTCodeType.ValidFlag = ctValidFlag.Value
        oBCMTCodeType.CodeNameC = txtCodeNameC.Value
        oBCMTCodeType.CodeNameE = txtCodeNameE.Value
        oBCMTCodeType.CodeVersion = txtCodeVersion.Value
        oBCMTCodeType.CodeIndex = txtCodeIndex.Value
        ' CInt rounds half to even, so 2.5 becomes 2 and 3.5 becomes 4.
        oBCMTCodeType.CodeCount = CInt(nmCodeCount.Value)
        oBCMTCodeType.CodeBegin = txtCodeBegin.Value
        oBCMTCodeType.CodeDescribe = txtCodeDescribe.Value
        oBCMTCodeType.CodeNote = txtCodeNote.Value
        oBCMTCodeType.CodeValue = txtCodeValue.Value
        oBCMTCodeType.CodeType = ctCodeType.Value

        oBCMTCodeType.BelongIdx = txtBelongIdx.Value
        oBCMTCodeType.BelongVal = txtBelongVel.Value
    End Sub
    Private Sub PrvCheck()
        Call PageChkPrvObject(0, oBCMTCodeType)
    End Sub
End Class
