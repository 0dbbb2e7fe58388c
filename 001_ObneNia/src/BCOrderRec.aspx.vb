Imports Fennoza.AWWMSMain

Public Class BCOrderRec
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' oBCOrder is created anew on every request and nothing keeps it between postbacks, so each
    ''' handler that needs the stored record must load it again by m_lKeyID.
    ''' </summary>
    Public oBCOrder As New BCOrder

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ''Put user code to initialize the page here
        oBCOrder.SetService(G_objService)

        If Not Page.IsPostBack Then
            ' A key above zero opens an existing record; otherwise the form starts as a new
            ' record, defaulted to the current time and the LG_GetParaStr(101) value.
            If m_lKeyID > 0 Then
                Dim bRet As Boolean = oBCOrder.LoadFromDB(m_lKeyID)
                If bRet Then
                    Me.ShowFrObj()
                Else
                    ' On a failed load the controls stay empty, and the error text is both kept in
                    ' m_strErrorMsg and written straight into the response.
                    m_strErrorMsg = "Load Data Error!" + oBCOrder.ErrorMessage
                    Response.Write(oBCOrder.ErrorMessage)
                End If
            Else
                oBCOrder.MakingDate = Now()
                oBCOrder.MakingPersonNo = G_objService.LG_GetParaStr(101)
                Me.ShowFrObj()
            End If
        Else

        End If


        'BCOrderCargoNo 货零一致
        If mtBCOrderObjectNo.Value.ToString() <> "" Then
            ' This runs on postbacks too, so the cargo picker always follows the customer now
            ' chosen; single quotes are doubled, so a value A'1 yields " and CustomerNo='A''1'".
            mtBCOrderCargoNo.AttSQL = " and CustomerNo='" + Replace(mtBCOrderObjectNo.Value.ToString(), "'", "''") + "'"
        End If

        mtBCOrderObjectNo.SelPara = "BCOrderObjectNo"

        m_lInputChkIdx = DB.Consts.enumFunctionIDConst.BCOrderRec
        ' TabPara(0) below gives the tabs this record's key, which is not above zero while the
        ' record is unsaved.
        CtlTabExt1.FormPageIndex = DB.Consts.enumFunctionIDConst.BCOrderList

        '当前来源单据
        CtlTabExt1.TabPara(0) = m_lKeyID

        Me.BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        Me.BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
        ' Called last, so a finished record is locked after every control has been set up.
        Me.PrvCheck()
    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        Dim Ret As Boolean
        If m_lKeyID > 0 Then '单据已经存在
            ' Reloading gives SaveToDB the stored record to change, since oBCOrder here is a fresh
            ' object; if the load fails nothing is saved.
            Ret = oBCOrder.LoadFromDB(m_lKeyID)
            If Ret Then
                Me.SaveToObj()  '将界面数据-->DB Obj
                Ret = oBCOrder.SaveToDB()
                If Ret Then
                    '不用重新LoadForm
                    Me.ViewState("VS_ObjStatus") = CalvoBex.SysConst.SysObjStatusConstants.SaveToDB
                Else
                    m_strErrorMsg = "objStatus=" & oBCOrder.ObjStatus & "Save Data Error!" + oBCOrder.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" + oBCOrder.ErrorMessage + "Key=" & m_lKeyID
            End If
        Else
            Me.SaveToObj()
            Ret = oBCOrder.SaveToDB()
            '不用重新LoadForm
            If Ret Then
                ' BCOrderID is only known after the first save; it is handed on so the page treats
                ' the record as existing from then on.
                PageAfterSaveInit(oBCOrder.BCOrderID, "", 0)
            Else
                m_strErrorMsg = "Save Data Error!" + oBCOrder.ErrorMessage
            End If
        End If

    End Sub

    ''' <summary>
    ''' Mirrors SaveToObj field for field; a new field must be added to both or it will be shown but
    ''' not saved, or saved but not shown.
    ''' </summary>
    Private Sub ShowFrObj()
        mtBCOrderObjectNo.Value = oBCOrder.BCOrderObjectNo
        mtBCOrderCargoNo.Value = oBCOrder.BCOrderCargoNo
        txtBCOrderNote.Value = oBCOrder.BCOrderNote
        nmMakeCount.Value = oBCOrder.MakeCount
        dtMakingDate.Value = oBCOrder.MakingDate
        mtMakingPersonNo.Value = oBCOrder.MakingPersonNo
        mtDepartmentNo.Value = oBCOrder.DepartmentNo
        ctBCOrderOverFlag.Value = oBCOrder.BCOrderOverFlag
        dtBCOrderOverDate.Value = oBCOrder.BCOrderOverDate
        mtBCOrderOverPersonNo.Value = oBCOrder.BCOrderOverPersonNo
        dtBCOrderDate.Value = oBCOrder.BCOrderDate
        txtBCOrderCode.Value = oBCOrder.BCOrderCode
        txtBCOrderFlowNo.Value = oBCOrder.BCOrderFlowNo

    End Sub

    Private Sub SaveToObj()
        oBCOrder.BCOrderObjectNo = mtBCOrderObjectNo.Value
        oBCOrder.BCOrderCargoNo = mtBCOrderCargoNo.Value
        oBCOrder.BCOrderNote = txtBCOrderNote.Value
        oBCOrder.MakeCount = nmMakeCount.Value
        oBCOrder.MakingDate = dtMakingDate.Value
        oBCOrder.MakingPersonNo = mtMakingPersonNo.Value
        oBCOrder.DepartmentNo = mtDepartmentNo.Value
        oBCOrder.BCOrderOverFlag = ctBCOrderOverFlag.Value
        oBCOrder.BCOrderOverDate = dtBCOrderOverDate.Value
        oBCOrder.BCOrderOverPersonNo = mtBCOrderOverPersonNo.Value
        oBCOrder.BCOrderCode = txtBCOrderCode.Value
        oBCOrder.BCOrderDate = dtBCOrderDate.Value
        oBCOrder.BCOrderFlowNo = txtBCOrderFlowNo.Value
    End Sub

    ''' <summary>
    ''' Loads its own copy because on a postback oBCOrder is not yet loaded when Page_Load ends;
    ''' only BCOrderOverFlag = 1 locks the form, and new records are never locked.
    ''' </summary>
    Private Sub PrvCheck()
        If m_lKeyID > 0 Then
            Dim oA As New Fennoza.AWWMSMain.BCOrder
            oA.SetService(G_objService)
            If oA.LoadFromDB(m_lKeyID) Then
                If oA.BCOrderOverFlag = 1 Then
                    PageLockForm()
                End If
            End If

        End If
    End Sub

End Class
