Imports Fennoza.AWSysPrevlige
Imports WelraVio

Partial Public Class SysEDITypeRec
    Inherits SysPageBase
    ''' <summary>
    ''' One business object carries the record between the database and the controls, and the save
    ''' handler reloads it before copying the form values into it.
    ''' </summary>
    Public oSysEDIOpMTType As New Fennoza.AWSysPrevlige.SysEDIOpMTType

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        '在此处放置用户代码以初始化页面

        oSysEDIOpMTType.SetService(G_objService) '传递Service对象

        ' Controls are filled only on the first request; on postback they keep their posted
        ' values, which SaveToObj later reads.
        If Not IsPostBack Then
            ' A key greater than zero means an existing record is being edited, while zero or less
            ' opens a new one.
            If Me.m_lKeyID > 0 Then
                If oSysEDIOpMTType.LoadFromDB(Me.m_lKeyID) Then
                    Me.ShowFrObj()
                Else
                    ' If loading fails, the controls stay empty and the error goes both to the
                    ' page message and straight into the response.
                    Me.m_strErrorMsg = "Load Data Error!" & oSysEDIOpMTType.ErrorMessage
                    Response.Write(oSysEDIOpMTType.ErrorMessage)
                End If
            Else
                ' A new record gets defaults before it is shown: the making date is now and the
                ' making person comes from a service parameter.
                oSysEDIOpMTType.MakingDate = Now()
                oSysEDIOpMTType.MakingPersonNo = G_objService.LG_GetParaStr(101)

                Me.ShowFrObj()
            End If
        Else
        End If

        ' The caption and tooltip are looked up by number on every request, postbacks included, so
        ' they are set again after each save.
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes.Item("title") = G_objService.DB_GetFieldCaption(7004009)
        ' The permission check runs after the object has been loaded or given defaults, so it sees
        ' the record's current state.
        Me.PrvCheck()
    End Sub

#Region " WebControl Events "
    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        ' For an existing record, the stored row is loaded first so that SaveToDB updates it, and
        ' then the form values overwrite its fields.
        If m_lKeyID > 0 Then
            If oSysEDIOpMTType.LoadFromDB(m_lKeyID) = True Then
                SaveToObj()

                If oSysEDIOpMTType.SaveToDB = True Then
                    ' After a successful update the page stays on the same key and only records
                    ' the saved status in ViewState.
                    ViewState("VS_ObjStatus") = CalvoBex.SysConst.SysObjStatusConstants.objStatus_Saved
                Else
                    Me.m_strErrorMsg = "objStatus=" & CStr(oSysEDIOpMTType.ObjStatus) & "Save Data Error!" & oSysEDIOpMTType.ErrorMessage
                End If
            Else
                Me.m_strErrorMsg = "Save Data But Load Error!" & oSysEDIOpMTType.ErrorMessage & "Key=" & m_lKeyID
            End If
        Else
            Me.SaveToObj()

            If oSysEDIOpMTType.SaveToDB = True Then
                ' A new record only has its ID after SaveToDB, and that ID is passed on so the
                ' page can continue as an existing record.
                Me.PageAfterSaveInit(CStr(oSysEDIOpMTType.EDIOpMTTypeID), "", 0)
            Else
                Me.m_strErrorMsg = "Save Data Error!" & oSysEDIOpMTType.ErrorMessage
            End If
        End If
    End Sub
#End Region '===============   WebControl  Events End =========================================


    ''' <summary>
    ''' Copies every object property into its control, and SaveToObj copies the same fields back, so
    ''' any new field must be added to both.
    ''' </summary>
    Private Sub ShowFrObj()
        Me.nmEDIOpTypeIdx.Value = oSysEDIOpMTType.EDIOpTypeIdx

        Me.txtEDIOpTypeName.Value = oSysEDIOpMTType.EDIOpTypeName

        Me.txtEDIOpMethod.Value = oSysEDIOpMTType.EDIOpMethod

        Me.ctMTInOutType.Value = oSysEDIOpMTType.MTInOutType

        Me.txtMTSendURL.Value = oSysEDIOpMTType.MTSendURL
        Me.txtMTSendParaOther.Value = oSysEDIOpMTType.MTSendParaOther
        Me.txtMTSendParaData.Value = oSysEDIOpMTType.MTSendParaData

        Me.ctValidFlag.Value = oSysEDIOpMTType.ValidFlag

        Me.dtMakingDate.Value = oSysEDIOpMTType.MakingDate

        Me.mtMakingPersonNo.Value = oSysEDIOpMTType.MakingPersonNo

        Me.txtMTEDIUid.Value = oSysEDIOpMTType.MTEDIUid
        Me.txtMTEDIPwd.Value = oSysEDIOpMTType.MTEDIPwd
        Me.txtMTEDINote.Value = oSysEDIOpMTType.MTEDINote

    End Sub

    Private Sub SaveToObj()
        ' CInt rounds halves to even, so for example 2.5 becomes 2 and 3.5 becomes 4.
        Me.oSysEDIOpMTType.EDIOpTypeIdx = CInt(Me.nmEDIOpTypeIdx.Value)

        Me.oSysEDIOpMTType.EDIOpTypeName = Me.txtEDIOpTypeName.Value

        Me.oSysEDIOpMTType.EDIOpMethod = Me.txtEDIOpMethod.Value

        Me.oSysEDIOpMTType.MTInOutType = Me.ctMTInOutType.Value

        Me.oSysEDIOpMTType.MTSendURL = Me.txtMTSendURL.Value
        Me.oSysEDIOpMTType.MTSendParaOther = Me.txtMTSendParaOther.Value
        Me.oSysEDIOpMTType.MTSendParaData = Me.txtMTSendParaData.Value

        Me.oSysEDIOpMTType.ValidFlag = Me.ctValidFlag.Value

        Me.oSysEDIOpMTType.MakingDate = Me.dtMakingDate.Value

        Me.oSysEDIOpMTType.MakingPersonNo = Me.mtMakingPersonNo.Value

        Me.oSysEDIOpMTType.MTEDIUid = Me.txtMTEDIUid.Value
        Me.oSysEDIOpMTType.MTEDIPwd = Me.txtMTEDIPwd.Value
        Me.oSysEDIOpMTType.MTEDINote = Me.txtMTEDINote.Value
    End Sub

    Private Sub PrvCheck()
        Me.PageChkPrvObject(0, Me.oSysEDIOpMTType)
    End Sub
End Class
