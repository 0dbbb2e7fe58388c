''' <summary>
''' Edits a single picture record tied to an order bill and a house bill, held in an SvcOrderPic
''' object that is recreated on every request. On the first request, Page_Load loads the record
''' named by MainKey, or prepares defaults when that key is not positive. It stores the edit status
''' (Idle or Loaded) and the record key in ViewState, because nothing else survives the postback. On
''' Save, DoSave copies form values into the object through SaveToObj. It then inserts a new row
''' attached to OBLID/HBLID when the status is Idle, or reloads the row by the stored key and
''' updates it when the status is Loaded. New resets the status to Idle and the key to -1, so the
''' next Save inserts. ShowFrObj pushes the object's values back onto the form controls, and it also
''' reads the picture size directly from the database.
''' </summary>
Public Class SvcOrderSubPic
    Inherits WelraVio.SysPageBase
    Dim oPic As New AWSvcMain.SvcOrderPic

    Public lOBLID As Integer
    Public lHBLID As Integer
    Public lOK As Integer = 0

    Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lOBLID = CInt(G_objService.SB_MyVal(Request("OBLID")))
        lHBLID = CInt(G_objService.SB_MyVal(Request("HBLID")))

        Dim lNewKey As Integer
        Dim sCurObjStatus As CalvoBex.SysConst.SysObjStatusConstants

        sCurObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Idle
        ' The service must be attached before LoadFromDB or SaveToDB can reach the database.
        oPic.SetService(G_objService)

        If (Page.IsPostBack = False) Then
            lNewKey = CInt(G_objService.SB_MyVal(Request("MainKey")))
            ' A missing or non-positive MainKey is stored as -1, which marks a record not yet
            ' saved.
            If (lNewKey > 0) Then
                ViewState.Item("VS_IDKey") = lNewKey
            Else
                ViewState.Item("VS_IDKey") = -1
            End If

            If (lNewKey > 0) Then
                If oPic.LoadFromDB(lNewKey) Then
                    sCurObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Loaded
                    ' Loaded is recorded only after a successful load; a failed load leaves no
                    ' status in ViewState and writes the error into the response.
                    ViewState.Item("VS_ObjStatus") = sCurObjStatus
                    '显示
                    ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" + oPic.ErrorMessage
                    Response.Write(oPic.ErrorMessage)
                End If
            Else
                ' A new record starts with the current time and the logged-in user parameter as
                ' its maker.
                oPic.MakingDate = Now()
                oPic.MakingPersonNo = G_objService.LG_GetParaStr(101)
                ShowFrObj()
            End If
        Else
        End If
        ' Captions are reapplied on every request, postbacks included.
        Me.BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        Me.BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)


        PrvCheck()
    End Sub
    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub

    Private Sub BtnNew_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnNew.ServerClick
        DoNew()
        lOK = 1
    End Sub

    Private Function DoSave() As Boolean
        Dim sIDKey As String
        Dim lIDKey As Integer
        Dim sCurObjStatus As CalvoBex.SysConst.SysObjStatusConstants

        ' The status comes from ViewState, because the oPic field is freshly constructed on each
        ' postback.
        sCurObjStatus = modGlobal.G_GetFormObjStatus(ViewState("VS_ObjStatus"))

        oPic.SetService(G_objService)

        Select Case sCurObjStatus
            '保存
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Idle
                SaveToObj()
                UplodaFile()
                ' Bill IDs come from the current request's OBLID/HBLID and are stamped only on
                ' insert; the update path keeps whatever the reloaded row holds.
                oPic.OrderBillID = lOBLID
                oPic.HBillID = lHBLID
                oPic.MakingDate = Now()
                oPic.MakingPersonNo = G_objService.LG_GetParaStr(101)
                If oPic.SaveToDB() Then
                    ViewState.Item("VS_ObjStatus") = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Loaded
                    ViewState.Item("VS_IDKey") = oPic.OrderPicID
                    ' After an insert, the new key is passed along with a query such as
                    ' "OBLID=5&HBLID=7" to the base page's post-save handling.
                    PageAfterSaveInit(CStr(oPic.OrderPicID), "OBLID=" & oPic.OrderBillID & "&HBLID=" & oPic.HBillID, 1)
                Else
                    m_strErrorMsg = "Save Data Error!" + oPic.ErrorMessage
                End If
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Loaded
                '重载有效值
                sIDKey = modGlobal.G_GetFormIDKeyStr(ViewState("VS_IDKey"))
                lIDKey = CInt(sIDKey)

                ' Reloading before SaveToObj means that fields not on the form keep their stored
                ' values, and only the edited fields are overwritten.
                If (oPic.LoadFromDB(lIDKey)) Then
                    SaveToObj()
                    UplodaFile()

                    If oPic.SaveToDB() Then
                        ViewState.Item("VS_ObjStatus") = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Loaded
                    Else
                        m_strErrorMsg = "objStatus=" & Convert.ToString(CInt(oPic.ObjStatus)) & "Save Data Error!" + oPic.ErrorMessage
                    End If
                Else
                    m_strErrorMsg = "Save Data But Load Error!" + oPic.ErrorMessage & "Key=" & Convert.ToString(lIDKey)
                End If
        End Select
    End Function

    Private Function DoNew() As Boolean
        ViewState.Item("VS_ObjStatus") = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Idle
        ViewState.Item("VS_IDKey") = -1

        ' Resets the object's status, and also the ViewState status, so a later Save takes the
        ' Idle insert path.
        oPic.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Idle
        oPic.MakingDate = Now()
        oPic.MakingPersonNo = G_objService.LG_GetParaStr(101)
        ShowFrObj()
    End Function
  
    Private Sub ShowFrObj()
        ' PicSize is looked up by the request's MainKey, not by the ViewState key or by oPic.
        ' After New or an insert, it therefore still reflects the record named in the URL.
        Dim lNewKey As Integer = CInt(G_objService.SB_MyVal(Request("MainKey")))
        Dim oGroup As ADODB.Recordset
        Dim sSelectSQL As String = ""

        sSelectSQL = "Select * From SvcOrderPic Where OrderPicID = '" & lNewKey & "'"

        oGroup = G_objService.DB_ExecSelectSQL(sSelectSQL, False)

        ' BOF and EOF both true means no row matched, so the size box is cleared.
        If Not (oGroup.BOF And oGroup.EOF) Then
            txtPicSize.Value = G_objService.SB_MyTrim(oGroup.Fields("PicSize").Value)
        Else
            txtPicSize.Value = ""
        End If
        txtPicNote.Value = oPic.PicNote
        dtMakingDate.Value = oPic.MakingDate
        mtMakingPersonNo.Value = oPic.MakingPersonNo
        mtPicDocumentNo.Value = oPic.PicDocumentNo
        txtPicFileName.Value = oPic.PicFileName
        ctPicFromType.Value = oPic.PicFromType
        CtlPicShowType.Value = oPic.PicShowType

        ' Syncs the public bill fields from the object, replacing the values Page_Load read from
        ' the request.
        lOBLID = oPic.OrderBillID
        lHBLID = oPic.HBillID
    End Sub

    Private Sub SaveToObj()
        oPic.PicFileName = txtPicFileName.Value
        oPic.PicNote = txtPicNote.Value
        oPic.PicDocumentNo = mtPicDocumentNo.Value
        oPic.PicFromType = ctPicFromType.Value
        oPic.PicShowType = CtlPicShowType.Value
    End Sub

    Private Function UplodaFile() As Boolean
        Dim sTemp, sFileName As String
        Dim ibc As Integer
        Dim buf() As Byte


        sTemp = SelectFile.PostedFile.FileName

        If sTemp.Length > 0 Then
            ' Passes the backslash segment count as the item index, so a client path such as
            ' "C:\x\pic.jpg" yields its final segment.
            sFileName = G_objService.SB_SeperateGetItem(sTemp, G_objService.SB_SeperateGetCount(sTemp, "\"), "\")


            'save file
            ibc = SelectFile.PostedFile.ContentLength
            ' ReDim takes an upper bound, so the buffer has ContentLength + 1 bytes; Read fills at
            ' most ContentLength of them.
            ReDim buf(ibc)

            SelectFile.PostedFile.InputStream.Read(buf, 0, ibc)

            ' True only means a file was posted; an empty file name returns False.
            Return True
        Else
            Return False
        End If
    End Function


    Private Sub PrvCheck()
    End Sub

End Class
