Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports CalvoBex
Imports WelraVio
Partial Public Class SysPrvQryDtlRec
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Edits one privilege-detail record held in oPrvDetail, which is bound to the service on every
    ''' request. On the first request it loads the record by m_lKeyID when that key is positive and
    ''' copies its fields into the controls through ShowFrObj. Saving copies the control values into
    ''' the object through SaveToObj and writes it back. An existing record is reloaded first, while
    ''' a new record goes through PageAfterSaveInit with its PrvDetailID.
    ''' </summary>
    Public oPrvDetail As New Fennoza.AWSysPrevlige.SysPreviligeDetail()
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' 在此处放置用户代码以初始化页面
        oPrvDetail.SetService(G_objService)
        If Not Page.IsPostBack Then
            ' A key of zero or less means a new record, so the object's unloaded values are shown.
            If m_lKeyID > 0 Then
                If oPrvDetail.LoadFromDB(m_lKeyID) = True Then
                    ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" & oPrvDetail.ErrorMessage
                    Response.Write(oPrvDetail.ErrorMessage)
                End If
            Else
                ShowFrObj()
            End If
        Else

        End If
        ' Set outside the postback check so the client change handler is attached on every
        ' request.
        ctPrvDefValue.AttEvents = "onchange|OnDefPrvChange()"
    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles BtnSave.ServerClick
        If m_lKeyID > 0 Then
            ' Reloading before SaveToObj means fields the form does not hold keep their stored
            ' values.
            If oPrvDetail.LoadFromDB(m_lKeyID) = True Then
                SaveToObj()
                If oPrvDetail.SaveToDB() Then
                    Me.ViewState("VS_ObjStatus") = SysConst.SysObjStatusConstants.STA_SAVED_FLAG
                Else
                    ' The object's status is included in the message so a failed save can be told
                    ' apart from a failed load.
                    m_strErrorMsg = "objStatus=" & System.Convert.ToString(CInt(oPrvDetail.ObjStatus)) & "Save Data Error!" & oPrvDetail.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oPrvDetail.ErrorMessage & "Key=" & m_lKeyID
            End If
        Else
            SaveToObj()
            If oPrvDetail.SaveToDB() Then
                PageAfterSaveInit(oPrvDetail.PrvDetailID, "", 0)
            Else
                m_strErrorMsg = "Save Data Error!" & oPrvDetail.ErrorMessage
            End If
        End If
    End Sub

    Private Sub ShowFrObj()
        nmPrvItemIndex.Value() = oPrvDetail.PrvItemIndex
        ctOperatorType.Value() = oPrvDetail.OperatorType
        ctValueType.Value() = oPrvDetail.ValueType
        txtMyValue.Value() = oPrvDetail.MyValue
        ctRelationType.Value() = oPrvDetail.RelationType
        nmDBFieldIndex.Value() = oPrvDetail.DBFieldIndex
        nmFormListIndex.Value() = oPrvDetail.FormListIndex
        nmOrderIdx.Value() = oPrvDetail.OrderIdx
        ctBracketLeft.Value() = oPrvDetail.BracketLeft
        ctBracketRight.Value() = oPrvDetail.BracketRight
        ' The description is not part of the detail record. It is read from the item at
        ' PrvItemIndex, and SaveToObj never writes it back.
        Dim oItem = New Fennoza.AWSysPrevlige.SysPreviligeItem
        oItem.SetService(G_objService)
        oItem.LoadFromDB(oPrvDetail.PrvItemIndex)
        txtDescription.Value = oItem.Description
    End Sub

    Private Sub SaveToObj()
        ' CInt rounds fractional input to the nearest even integer, so 2.5 becomes 2 and 3.5
        ' becomes 4.
        oPrvDetail.PrvItemIndex = CInt(nmPrvItemIndex.Value())
        oPrvDetail.OperatorType = ctOperatorType.Value()
        oPrvDetail.ValueType = ctValueType.Value()
        oPrvDetail.MyValue = txtMyValue.Value()
        oPrvDetail.RelationType = ctRelationType.Value()
        oPrvDetail.DBFieldIndex = CInt(nmDBFieldIndex.Value)
        oPrvDetail.FormListIndex = CInt(nmFormListIndex.Value())
        oPrvDetail.OrderIdx = CInt(nmOrderIdx.Value())
        oPrvDetail.BracketLeft = ctBracketLeft.Value
        oPrvDetail.BracketRight = ctBracketRight.Value
    End Sub


End Class
