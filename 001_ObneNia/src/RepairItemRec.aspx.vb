Option Explicit On

Imports AWSvcMain


''' <summary>
''' Edit page for one repair item: the record named by MainKey, or new defaults, is shown on first
''' load, and the save button writes the form back.
''' </summary>
Public Class MTRepairItemRec
    Inherits WelraVio.SysPageBase

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    Private Sub InitializeComponent()

    End Sub


#End Region
    ''' <summary>
    ''' Page_Load gives this object its service on every request, and Load runs before the button's
    ''' ServerClick, so DoSave always finds it wired.
    ''' </summary>
    Public oRepairItem As New AWSvcMain.MTRepairItem
    Public lMaintainType As CalvoBex.SysConst.MaintainTypeConstants
    Public lOPType As Integer

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Put user code to initialize the page here

        Dim lKey As String
        oRepairItem.SetService(G_objService)

        lKey = G_objService.SB_MyTrim(Request("MainKey"))
        ' Read on postbacks too, because DoSave passes it on to PageAfterSaveInit after a new
        ' record is saved.
        lMaintainType = G_objService.SB_MyVal(Request("MTType"))
        lOPType = G_objService.SB_MyVal(Request("OPType"))
        ' ShowFrObj runs only on the first request, so a postback does not refill the form before
        ' SaveToObj reads it.
        If Not IsPostBack Then
            If lKey.Length > 0 Then '有主键，从数据库读出
                If oRepairItem.LoadFromDB(lKey) Then
                    ShowFrObj()
                Else
                    ' On a failed load the message goes both to m_strErrorMsg and straight into
                    ' the response, and the form stays empty.
                    m_strErrorMsg = "Load Data Error!" & oRepairItem.ErrorMessage
                    Response.Write(oRepairItem.ErrorMessage)
                End If
            Else        '新加来的
                oRepairItem.MakingDate = Now()
                oRepairItem.MakingPersonNo = G_objService.LG_GetParaStr(101)
                ' The number comes from SB_GetNextIndex, using field names 0 and 1 of maintain
                ' type 68 and "0001" as the start; creator and department come from login
                ' parameters 101 and 100.
                oRepairItem.RepairItemNo = G_objService.SB_GetNextIndex(G_objService.MT_GetMaintainFieldName(CType(68, CalvoBex.SysConst.MaintainTypeConstants), 0), G_objService.MT_GetMaintainFieldName(CType(68, CalvoBex.SysConst.MaintainTypeConstants), 1), "", "0001")
                oRepairItem.DepartmentNo = G_objService.LG_GetParaStr(100)
                oRepairItem.ValidFlag = 1
                ShowFrObj()
            End If
        Else
        End If
        ' A key means an existing record, so its number is locked on every request.
        If lKey.Length > 0 Then
            txtRepairItemNo.Locked = True
        End If

        ' PrvCheck
        PrvCheck()
        m_lInputChkIdx = 50068
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
    End Sub


    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub

    Private Function DoSave() As Boolean

        Dim lKey As String

        lKey = G_objService.SB_MyTrim(Request("MainKey"))
        ' An edit reloads the stored record first, so its fields that SaveToObj does not set keep
        ' their stored values.
        If lKey.Length > 0 Then '有主键，从数据库读出
            If oRepairItem.LoadFromDB(lKey) Then
                SaveToObj()
                If oRepairItem.SaveToDB Then
                Else
                    m_strErrorMsg = "Save Data Error!" & oRepairItem.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oRepairItem.ErrorMessage & "Key=" & Convert.ToString(lKey)
            End If
        Else        '新加来的
            SaveToObj()
            oRepairItem.DepartmentNo = G_objService.LG_GetParaStr(100)
            If oRepairItem.SaveToDB() Then
                ' Only a new record reaches PageAfterSaveInit, with its generated number and
                ' "&MTType=" plus lMaintainType as a number.
                PageAfterSaveInit(oRepairItem.RepairItemNo, "&MTType=" & CInt(lMaintainType).ToString(), 1)
            Else
                m_strErrorMsg = "Save Data Error!" & oRepairItem.ErrorMessage
            End If
        End If


    End Function

    ''' <summary>
    ''' Mirrors SaveToObj field for field; a field added to one must be added to the other.
    ''' </summary>
    Private Sub ShowFrObj()

        txtRepairItemNo.Value = oRepairItem.RepairItemNo
        txtRemberCode.Value = oRepairItem.RemberCode
        txtStandarCode.Value = oRepairItem.StandarCode
        txtRepairItemNameC.Value = oRepairItem.RepairItemNameC
        txtRepairItemNameE.Value = oRepairItem.RepairItemNameE

        ctValidFlag.Value = oRepairItem.ValidFlag
        mtMakingPersonNo.Value = oRepairItem.MakingPersonNo
        dtMakingDate.Value = oRepairItem.MakingDate
        nmRepairHour.Value = oRepairItem.RepairHour

        txtNote.Value = oRepairItem.Note

        ctTruckType.Value = oRepairItem.TruckType
        nmUnitPrice.Value = oRepairItem.UnitPrice
    End Sub


    Private Sub SaveToObj()

        oRepairItem.RepairItemNo = txtRepairItemNo.Value
        oRepairItem.RemberCode = txtRemberCode.Value
        oRepairItem.StandarCode = txtStandarCode.Value
        oRepairItem.RepairItemNameC = txtRepairItemNameC.Value
        oRepairItem.RepairItemNameE = txtRepairItemNameE.Value

        oRepairItem.ValidFlag = ctValidFlag.Value
        oRepairItem.MakingPersonNo = mtMakingPersonNo.Value
        oRepairItem.MakingDate = dtMakingDate.Value
        oRepairItem.RepairHour = nmRepairHour.Value

        oRepairItem.Note = txtNote.Value

        oRepairItem.TruckType = ctTruckType.Value
        oRepairItem.UnitPrice = nmUnitPrice.Value
    End Sub


    Private Sub PrvCheck()
        ' Privilege 1419 is checked against oRepairItem as Page_Load left it, then against the
        ' form.
        PageChkPrvObject(1419, oRepairItem)
        PageChkPrvForm(1419)
    End Sub
End Class
