Imports Fennoza.AWSysPrevlige
Imports CalvoBex.SysConst
Imports System.Data.SqlClient
Imports ADODB


''' <summary>
''' Edit page for one SysFrame record. A positive m_lKeyID edits that record, and zero or less
''' creates a new one.
''' </summary>
Public Class SysFrameRec
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' One SysFrame per request: Page_Load or the save handler fills it, then ShowFrObj, SaveToObj
    ''' and PrvCheck all read or write this same instance.
    ''' </summary>
    Public OSysFrame As New SysFrame()
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The service must be attached before LoadFromDB or SaveToDB can run.
        OSysFrame.SetService(CType(G_objService, CalvoBex.SysServer))

        ' Controls are filled only on the first request, so postbacks keep the values the user
        ' typed.
        If Not Page.IsPostBack Then
            If m_lKeyID > 0 Then
                ' The key of an existing record cannot be edited.
                nmFrameIndex.Locked = True
                If OSysFrame.LoadFromDB(m_lKeyID) Then
                    Call ShowFrObj()
                Else
                    ' A load failure is kept in m_strErrorMsg and also written straight into the
                    ' response.
                    m_strErrorMsg = "Load Data Error!" & OSysFrame.ErrorMessage
                    Response.Write(OSysFrame.ErrorMessage)
                End If
            Else
                Call ShowFrObj()

            End If

        Else
        End If

        ' The button caption and tooltip are looked up by id on every request, postbacks included.
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
        Call PrvCheck()
    End Sub 'Page_Load

    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        If m_lKeyID > 0 Then
            ' The stored record is reloaded before the form values are copied over it, so SaveToDB
            ' writes to the record that was loaded.
            If OSysFrame.LoadFromDB(m_lKeyID) Then
                Call SaveToObj()
                If OSysFrame.SaveToDB() Then
                    ViewState("VS_ObjStatus") = SysObjStatusConstants.SysObjStatus_Changed
                Else
                    m_strErrorMsg = "objStatus=" & Convert.ToString(CInt(OSysFrame.ObjStatus)) & "Save Data Error!" & OSysFrame.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & OSysFrame.ErrorMessage & "Key=" & m_lKeyID
            End If

        Else
            ' A new frame takes its MenuItemCode from the trimmed FatherKey request value.
            OSysFrame.MenuItemCode = G_objService.SB_MyTrim(Request("FatherKey"))
            Call SaveToObj()
            If OSysFrame.SaveToDB Then
                G_objService.Sys_WriteDebug("lkey", OSysFrame.FrameIndex)
                ' After the first save, the new FrameIndex is passed on as the page's key.
                Call PageAfterSaveInit(OSysFrame.FrameIndex, "", 0)
            Else
                m_strErrorMsg = "Save Data Error!" & OSysFrame.ErrorMessage
            End If

        End If
    End Sub

    Private Sub ShowFrObj()
        nmFrameIndex.Value = OSysFrame.FrameIndex
        ctFrameType.Value = OSysFrame.FrameType
        txtFrameName.Value = OSysFrame.FrameName

        nmFormQryIdx.Value = OSysFrame.FormQryIdx
        nmFormListIdx.Value = OSysFrame.FormListIdx
        nmFormRecIdx.Value = OSysFrame.FormRecIdx

        nmFormPageIndex.Value = OSysFrame.FormPageIndex
        txtASPXName.Value = OSysFrame.ASPXName
        ctValidFlag.Value = OSysFrame.ValidFlag

        txtDescription.Value = OSysFrame.Description
        nmFrameCapIndex.Value = OSysFrame.FrameCapIndex
        nmOrderIdx.Value = OSysFrame.OrderIdx
    End Sub

    Private Sub SaveToObj()
        ' FrameIndex is copied back even though the control is locked for existing records.
        OSysFrame.FrameIndex = nmFrameIndex.Value
        OSysFrame.FrameType = ctFrameType.Value
        OSysFrame.FrameName = txtFrameName.Value

        OSysFrame.FormQryIdx = nmFormQryIdx.Value
        OSysFrame.FormListIdx = nmFormListIdx.Value
        OSysFrame.FormRecIdx = nmFormRecIdx.Value
        OSysFrame.FormPageIndex = nmFormPageIndex.Value
        OSysFrame.ASPXName = txtASPXName.Value
        OSysFrame.ValidFlag = ctValidFlag.Value
        OSysFrame.Description = txtDescription.Value
        OSysFrame.FrameCapIndex = nmFrameCapIndex.Value
        OSysFrame.OrderIdx = nmOrderIdx.Value

    End Sub

    ''' <summary>
    ''' Returns True when at least one SysFrame row has this FrameIndex; quotes are doubled, so O'B
    ''' is searched as 'O''B'.
    ''' </summary>
    Public Function SubIsKeyExist(ByVal strMyFrameIndex As String) As Boolean
        Dim objRs As Recordset
        Dim strSQL As String
        strSQL = " select FrameIndex " & " from SysFrame" & " where " & " FrameIndex='" & Replace(strMyFrameIndex, "'", "''") & "'"
        objRs = G_objService.DB_ExecSelectSQL(strSQL, False)
        If objRs.EOF Then
            Return False
        Else
            Return True
        End If

    End Function

    Private Sub PrvCheck()
        ' Runs after the record is loaded or filled, so it checks the current object.
        Call PageChkPrvObject(0, OSysFrame)

    End Sub

End Class 'SysFrameRec
