' Shows and saves one SysConst record through a Fennoza SysConst object tied to the page's
' service. On first load it fills the form from the object, loading it by key when the key is
' positive. Saving reloads that record, or starts a new one under the parent type, then copies the
' form into the object and writes it to the database. Errors go into the base page's message.
' Every request ends with a privilege check on the object.
Imports CalvoBex
Imports CalvoBex.Utility
Imports CalvoBex.SysConst
Imports Fennoza.AWSysData
Imports WelraVio
Imports AlleVel
Partial Public Class SysConstRec
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' A new object is made on each request, so a postback keeps nothing that was loaded earlier.
    ''' </summary>
    Public oSysConst As Fennoza.AWSysPrevlige.SysConst = New Fennoza.AWSysPrevlige.SysConst

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The service must be set before any LoadFromDB or SaveToDB call.
        oSysConst.SetService(G_objService)
        If (Not Page.IsPostBack) Then
            If m_lKeyID > 0 Then
                If Not oSysConst.LoadFromDB(m_lKeyID) Then
                    m_strErrorMsg = "Load Data Error!" & oSysConst.ErrorMessage
                    Response.Write(oSysConst.ErrorMessage)
                Else
                    ShowFrObj()
                End If
            Else
                ' A new record shows the object's default values.
                ShowFrObj()
            End If
        Else

        End If   '' IsPostBack
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
        PrvCheck()
    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        Dim bSaveOK As Boolean

        If m_lKeyID > 0 Then  '' Update
            ' Loading again brings back the stored record, because this request's object is still
            ' empty.
            bSaveOK = oSysConst.LoadFromDB(m_lKeyID)
            If bSaveOK Then
                SaveToObj()
                bSaveOK = oSysConst.SaveToDB()
                If bSaveOK Then
                    ' Records status 2 in ViewState after a successful update.
                    ViewState("VS_ObjStatus") = CType(2, CalvoBex.SysConst.SysObjStatusConstants)
                Else
                    m_strErrorMsg = "objStatus=" & Convert.ToString(CInt(oSysConst.ObjStatus)) & "Save Data Error!" & oSysConst.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oSysConst.ErrorMessage & "Key=" & m_lKeyID
            End If
        Else   ' Insert
            ' A new constant goes under the parent ID passed to the page.
            oSysConst.ConstTypeID = m_lFatherID
            SaveToObj()
            bSaveOK = oSysConst.SaveToDB()
            If bSaveOK Then
                ' Hands the new ConstIdx to the base page so it can continue as an existing
                ' record.
                PageAfterSaveInit(CStr(oSysConst.ConstIdx), "", 0)
            Else
                m_strErrorMsg = "Save Data Error!" & oSysConst.ErrorMessage
            End If
        End If
    End Sub

    Private Sub ShowFrObj()
        ctValidFlag.Value = oSysConst.ValidFlag
        nmOrderIdx.Value = oSysConst.OrderIdx
        txtConstValue.Value = CStr(oSysConst.ConstValue)
        txtLanguage0.Value = oSysConst.Language0
        txtLanguage1.Value = oSysConst.Language1
        txtLanguage2.Value = oSysConst.Language2
        txtNote.Value = oSysConst.Note
    End Sub

    Private Sub SaveToObj()
        oSysConst.ValidFlag = ctValidFlag.Value
        ' CInt rounds half to even, so "2.5" gives 2; blank or non-numeric text throws.
        oSysConst.OrderIdx = CInt(nmOrderIdx.Value)
        oSysConst.ConstValue = CInt(txtConstValue.Value)
        oSysConst.Language0 = txtLanguage0.Value
        oSysConst.Language1 = txtLanguage1.Value
        oSysConst.Language2 = txtLanguage2.Value
        oSysConst.Note = txtNote.Value
    End Sub

    Private Sub PrvCheck()
        PageChkPrvObject(0, oSysConst)
    End Sub
End Class
