Imports AWSvcMain
Imports WelraVio
Imports CalvoBex

Partial Public Class MTCustomDocRec
    Inherits SysPageBase

    ''' <summary>
    ''' Business object filled by LoadFromDB or SaveToObj and read back into the controls by
    ''' ShowFrObj.
    ''' </summary>
    Public oCustomDoc As New AWSvcMain.MTCustomDoc
    Public lMainKey As String

    Public Sub New()
        AddHandler Load, AddressOf Page_Load
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oCustomDoc.SetService(G_objService)
        lMainKey = G_objService.SB_MyTrim(Request("MainKey"))
        If Not IsPostBack Then
            If lMainKey.Length > 0 Then
                If oCustomDoc.LoadFromDB(lMainKey) Then ShowFrObj() Else m_strErrorMsg = "Load Data Error!" & oCustomDoc.ErrorMessage
            Else
                oCustomDoc.ValidFlag = 1
                ShowFrObj()
            End If
            PrvCheck()
        End If
    End Sub

    Private Sub BtnSave_ServerClick(sender As Object, e As System.EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub

    Private Function DoSave() As Boolean
        ' The trimmed MainKey chooses the path: non-empty edits the stored record, empty creates a
        ' new one.
        Dim strKey As String = G_objService.SB_MyTrim(Request("MainKey"))

        If strKey.Length > 0 Then
            ' Loading before SaveToObj keeps any property the form does not set at its stored
            ' value.
            If oCustomDoc.LoadFromDB(strKey) Then
                SaveToObj()

                If oCustomDoc.SaveToDB Then
                    ' Unlike the container type page, both paths here call PageAfterSaveInit, each
                    ' with an empty extra query string and NoNeed.
                    PageAfterSaveInit(oCustomDoc.CustomDocNo, "", SysConst.MustUseMB2Constants.NoNeed)
                Else
                    m_strErrorMsg = "Save Data Error!" & oCustomDoc.ErrorMessage
                End If
            Else
                ' When the load fails, nothing is saved and the message includes the key that was
                ' tried.
                m_strErrorMsg = "Save Data But Load Error!" & oCustomDoc.ErrorMessage & "Key=" & Convert.ToString(strKey)
            End If
        Else
            SaveToObj()
            If oCustomDoc.SaveToDB Then '创建时保存
                PageAfterSaveInit(oCustomDoc.CustomDocNo, "", SysConst.MustUseMB2Constants.NoNeed)
            Else
                m_strErrorMsg = "Save Data Error!" & oCustomDoc.ErrorMessage
            End If
        End If
    End Function


    ''' <summary>
    ''' Mirror of SaveToObj over the same seven properties; keep both lists in step when a field is
    ''' added.
    ''' </summary>
    Private Sub ShowFrObj()
        txtCustomDocNo.Value = oCustomDoc.CustomDocNo
        txtRemberCode.Value = oCustomDoc.RemberCode
        txtCustomDocNameC.Value = oCustomDoc.CustomDocNameC
        txtCustomDocNameE.Value = oCustomDoc.CustomDocNameE
        ctCustomDocType.Value = oCustomDoc.CustomDocType
        ctValidFlag.Value = oCustomDoc.ValidFlag
        txtNote.Value = oCustomDoc.Note

    End Sub

    Private Sub SaveToObj()
        oCustomDoc.CustomDocNo = txtCustomDocNo.Value
        oCustomDoc.RemberCode = txtRemberCode.Value
        oCustomDoc.CustomDocNameC = txtCustomDocNameC.Value
        oCustomDoc.CustomDocNameE = txtCustomDocNameE.Value
        oCustomDoc.CustomDocType = ctCustomDocType.Value
        oCustomDoc.ValidFlag = ctValidFlag.Value
        oCustomDoc.Note = txtNote.Value

    End Sub

    Private Sub PrvCheck()
        ' Both rights checks here use privilege id 0, and unlike the container type page no
        ' control is ever locked.
        PageChkPrvObject(0, oCustomDoc)
        PageChkPrvForm(0)
    End Sub

End Class
