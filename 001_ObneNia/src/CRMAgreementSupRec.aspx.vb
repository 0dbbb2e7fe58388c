Imports CalvoBex
Public Class CRMAgreementSupRec
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' These fields are rebuilt on every request. Page_Load fills them from the query string before
    ''' any click handler runs, and BtnSave_ServerClick relies on that order.
    ''' </summary>
    Dim oCRMAgreementSup As SelveLio.CRMAgreementSup = New SelveLio.CRMAgreementSup()
    Dim strCRMAgreementNo As String = ""
    Dim lCRMAgreementSupID As Integer = 0

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面

        oCRMAgreementSup.SetService(G_objService)

        strCRMAgreementNo = G_objService.SB_MyTrim(Request.Item("CRMAgreementNo"))
        ' A MainKey above zero means an existing supplementary agreement is being edited. Zero or
        ' a missing key means a new one is being created.
        lCRMAgreementSupID = G_objService.SB_MyVal(Request.Item("MainKey"))

        ' Only the first request fills the controls. On postback the controls keep the user's
        ' input, which SaveToObj later reads.
        If IsPostBack = False Then
            If lCRMAgreementSupID > 0 Then

                If oCRMAgreementSup.LoadFromDB(lCRMAgreementSupID) = True Then
                    ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" & oCRMAgreementSup.ErrorMessage
                    Response.Write(oCRMAgreementSup.ErrorMessage)
                End If
            Else
                Dim StrColLen As Integer
                Dim StrMaxValue As String
                Dim StrFrontID As String

                ' The two filled elements form one WHERE clause. It matches codes that begin with
                ' the contract number and are exactly three characters longer. The first part's
                ' closing quote is the first character of the second part. For contract A100 this
                ' gives substring(CRMAgreementSupCode,1,4)='A100'and len(CRMAgreementSupCode)=7,
                ' which matches codes like A100-01.
                Dim StrWPLike(5) As String
                StrColLen = Len(strCRMAgreementNo)

                StrWPLike(0) = "substring(CRMAgreementSupCode,1," & StrColLen & ")='" & Replace(strCRMAgreementNo, "'", "''")
                StrWPLike(1) = "'and len(CRMAgreementSupCode)=" & (StrColLen + 3)

                StrMaxValue = G_objService.SB_GetNextIndex("CRMAgreementSup", "CRMAgreementSupCode", String.Concat(StrWPLike), "01")

                ' A result longer than four characters is used as the whole code. A shorter one,
                ' such as 02, is prefixed with the contract number, giving A100-02.
                If StrMaxValue.Length > 4 Then
                    StrFrontID = StrMaxValue
                Else

                    StrFrontID = strCRMAgreementNo + "-" + StrMaxValue

                End If


                ' The proposed code, date and current user are only shown here; nothing is stored
                ' until the save button is clicked.
                oCRMAgreementSup.CRMAgreementSupCode = StrFrontID
                oCRMAgreementSup.CRMAgreementNo = strCRMAgreementNo
                oCRMAgreementSup.MakingDate = Now()
                oCRMAgreementSup.MakingPersonNo = G_objService.LG_GetParaStr(101)
                ShowFrObj()
            End If
        Else

        End If

        m_lInputChkIdx = 7004
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)

        PrvCheck()
    End Sub

    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        lCRMAgreementSupID = G_objService.SB_MyVal(Request.Item("MainKey"))
        If lCRMAgreementSupID > 0 Then
            ' The stored record is reloaded first, so properties without a form control keep their
            ' saved values when SaveToObj overwrites the rest.
            If oCRMAgreementSup.LoadFromDB(lCRMAgreementSupID) = True Then
                SaveToObj()

                If oCRMAgreementSup.SaveToDB() = True Then
                    ViewState("VS_ObjStatus") = CType(SysConst.SysObjStatusConstants.SysObjStatusRead, SysConst.SysObjStatusConstants)
                Else
                    m_strErrorMsg = "objStatus=" & Convert.ToString(oCRMAgreementSup.ObjStatus) & "Save Data Error!" & oCRMAgreementSup.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oCRMAgreementSup.ErrorMessage & "Key=" & lCRMAgreementSupID
            End If
        Else
            ' No control holds the contract number, so a new record takes it from the query string
            ' read in Page_Load.
            oCRMAgreementSup.CRMAgreementNo = strCRMAgreementNo
            SaveToObj()
            If oCRMAgreementSup.SaveToDB() = True Then
                PageAfterSaveInit(oCRMAgreementSup.AgreementSupID, "", 0)
            Else
                m_strErrorMsg = "Save Data Error!" & oCRMAgreementSup.ErrorMessage
            End If
        End If
    End Sub

    ''' <summary>
    ''' ShowFrObj and SaveToObj copy the same five fields in opposite directions, so a field added
    ''' to one must be added to the other.
    ''' </summary>
    Private Sub ShowFrObj()
        txtCRMAgreementSupCode.Value = oCRMAgreementSup.CRMAgreementSupCode
        txtCRMAgreementContent.Value = oCRMAgreementSup.CRMAgreementContent
        mtCRMAgreementOpNo.Value = oCRMAgreementSup.CRMAgreementOpNo
        mtMakingPersonNo.Value = oCRMAgreementSup.MakingPersonNo
        dtMakingDate.Value = oCRMAgreementSup.MakingDate

    End Sub

    Private Sub SaveToObj()

        oCRMAgreementSup.CRMAgreementSupCode = txtCRMAgreementSupCode.Value
        oCRMAgreementSup.CRMAgreementContent = txtCRMAgreementContent.Value
        oCRMAgreementSup.CRMAgreementOpNo = mtCRMAgreementOpNo.Value
        oCRMAgreementSup.MakingPersonNo = mtMakingPersonNo.Value
        oCRMAgreementSup.MakingDate = dtMakingDate.Value

    End Sub

    Private Sub PrvCheck()
        PageChkPrvObject(0, oCRMAgreementSup)
    End Sub


End Class
