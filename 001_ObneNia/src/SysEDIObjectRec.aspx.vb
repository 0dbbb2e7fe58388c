' Edits one SysEDIObject record. Page_Load reads the key from the MainKey request value on every
' request and binds the service. On the first request it either loads and displays the record, or
' shows the object's initial values when the key is not positive. BtnSave_ServerClick reuses that
' key to choose between reloading and updating the stored record and saving a new one, with
' SaveToObj copying control values into the object first. ShowFrObj and SaveToObj map the same ten
' fields in opposite directions, so a field added to one needs adding to the other.
Imports System.Web.UI
Imports Fennoza.AWSysPrevlige

Partial Public Class SysEDIObjectRec
    Inherits WelraVio.SysPageBase


    Public oSysEDIObject As New SysEDIObject

    ''' <summary>
    ''' Zero or less marks a new record.
    ''' </summary>
    Private lKey As Integer
    Private lID As String
    Private strCustomerNo As String


#Region "Init Page"
    ''' <summary>
    ''' Request values are read before the postback check, so lKey is also set when the save handler
    ''' runs after Load.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load


        ''' Get ID
        lID = G_objService.SB_MyTrim(Request("MainID"))

        ''' Get Key
        lKey = CInt(G_objService.SB_MyVal(Request("MainKey")))

        ''' Get Customer NO
        strCustomerNo = G_objService.SB_MyTrim(Request("CustomerNo"))


        ''' 读取单据信息
        oSysEDIObject.SetService(G_objService)


        ' Controls are filled only on the first request, which keeps posted values intact for the
        ' save handler.
        If IsPostBack = False Then

            If lKey > 0 Then
                If oSysEDIObject.LoadFromDB(lKey) = True Then
                    ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" & oSysEDIObject.ErrorMessage
                    ' A load failure is both stored in m_strErrorMsg and written directly to the
                    ' response.
                    Response.Write(oSysEDIObject.ErrorMessage)
                End If

            Else
                ShowFrObj()
            End If
        End If

    End Sub

#End Region

    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick

        Dim blnRtn As Boolean
        If lKey > 0 Then
            ' The object is new on each request, so the stored record is reloaded and then
            ' overlaid with the form values.
            blnRtn = oSysEDIObject.LoadFromDB(lKey)
            If blnRtn = True Then
                SaveToObj()

                blnRtn = oSysEDIObject.SaveToDB()
                If blnRtn = False Then
                    m_strErrorMsg = "Save Data Error!" & oSysEDIObject.ErrorMessage
                End If


            Else
                ' Reached when the reload fails; the message carries the object's ObjStatus
                ' alongside its error text.
                m_strErrorMsg = "objStatus=" & Convert.ToString(oSysEDIObject.ObjStatus) & "Save Data Error!" & oSysEDIObject.ErrorMessage
            End If

        Else  ''' New Data
            SaveToObj()


            blnRtn = oSysEDIObject.SaveToDB()
            ' Success leaves the page unchanged; only failure sets a message.
            If blnRtn = True Then

            Else
                m_strErrorMsg = "Save Data Error!" & oSysEDIObject.ErrorMessage
            End If

        End If

    End Sub

    Private Sub ShowFrObj()
        nmEDIObjectID.Value = oSysEDIObject.EDIObjectID
        nmEDIRuleIdx.Value = oSysEDIObject.EDIRuleIdx
        txtEDIDesc.Value = oSysEDIObject.EDIDesc
        ctEDIType.Value = oSysEDIObject.EDIType
        mtObjectNo.Value = oSysEDIObject.ObjectNo
        ' RowStart is shown as text and parsed back with CInt in SaveToObj.
        txtRowStart.Value = CStr(oSysEDIObject.RowStart)
        mtMakingPersonNo.Value = oSysEDIObject.MakingPersonNo
        dtMakingDate.Value = oSysEDIObject.MakingDate
        ctExcelType.Value = oSysEDIObject.ExcelType
        ctValidFlag.Value = oSysEDIObject.ValidFlag

    End Sub

    Private Sub SaveToObj()

        ' CInt needs numeric text; an empty or non-numeric control value raises an exception
        ' rather than yielding zero.
        oSysEDIObject.EDIObjectID = CInt(nmEDIObjectID.Value)
        oSysEDIObject.EDIRuleIdx = CInt(nmEDIRuleIdx.Value)
        oSysEDIObject.EDIDesc = txtEDIDesc.Value
        oSysEDIObject.EDIType = ctEDIType.Value
        oSysEDIObject.ObjectNo = mtObjectNo.Value
        oSysEDIObject.RowStart = CInt(txtRowStart.Value)
        oSysEDIObject.MakingPersonNo = mtMakingPersonNo.Value
        oSysEDIObject.MakingDate = dtMakingDate.Value
        oSysEDIObject.ExcelType = ctExcelType.Value
        oSysEDIObject.ValidFlag = ctValidFlag.Value

    End Sub

End Class
