Imports CalvoBex.LanguageFlag
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Imports System.Data.SqlClient

Imports CalvoBex.clsSysStringMng

Imports WelraVio
Imports Fennoza.AWSysPrevlige
Imports AWSvcMain.Global_asax

''' <summary>
''' Edits one field mapping record of an EDI object. Page_Load reads the record key from the request
''' and binds the page's SysEDIObjField instance to the shared service. On the first request it
''' copies the record into the controls. The save handler moves control values back onto that object
''' through SaveToObj and writes it with SaveToDB. Load or save failures are reported through
''' m_strErrorMsg together with the object's error text. ASP.NET runs Page_Load before the click
''' event, so SetService is always called before any save.
''' </summary>
Public Class SysEDIObjFieldRec
    Inherits SysPageBase
    ''' <summary>
    ''' A new instance is created on every request, so between postbacks the record's state lives
    ''' only in the controls and in the request key.
    ''' </summary>
    Public oSysEDIObject As New SysEDIObjField

    Dim lKey As Integer
    Dim lID As String
    Dim strCustomerNo As String
    Protected Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        lID = G_objService.SB_MyTrim(Request("MainID"))
        ' A key of zero or less means a new record, both here and in BtnSave_ServerClick.
        lKey = CInt(G_objService.SB_MyVal(Request("MainKey")))
        strCustomerNo = G_objService.SB_MyTrim(Request("CustomerNo"))

        Me.oSysEDIObject.SetService(G_objService)
        ' Controls keep their posted values on postback, so they are filled from the object only
        ' on the first request.
        If IsPostBack = False Then

            If lKey > 0 Then
                If Me.oSysEDIObject.LoadFromDB(lKey) Then
                    ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" + Me.oSysEDIObject.ErrorMessage
                    Response.Write(Me.oSysEDIObject.ErrorMessage)
                End If
            Else
                ' With no key, the controls show the values of the newly created object.
                ShowFrObj()

            End If
        End If

    End Sub


    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick

        If lKey > 0 Then
            ' Loading first keeps any stored fields that SaveToObj does not copy.
            If Me.oSysEDIObject.LoadFromDB(lKey) Then
                SaveToObj()
                If Not Me.oSysEDIObject.SaveToDB() Then
                    m_strErrorMsg = "Save Data Error!" & Me.oSysEDIObject.ErrorMessage
                End If
            Else
                m_strErrorMsg = "objStatus=" & CInt(Me.oSysEDIObject.ObjStatus) & "Save Data Error!" & Me.oSysEDIObject.ErrorMessage

            End If
        Else
            SaveToObj()
            Dim bRet As Boolean = Me.oSysEDIObject.SaveToDB()
            If bRet Then
            Else
                m_strErrorMsg = "Save Data Error!" & Me.oSysEDIObject.ErrorMessage

            End If
        End If

    End Sub

    Private Sub ShowFrObj()
        Me.nmEDIObjFieldID.Value = Me.oSysEDIObject.EDIObjFieldID
        Me.nmEDIObjectID.Value = Me.oSysEDIObject.EDIObjectID
        Me.ctEDIFieldType.Value = Me.oSysEDIObject.EDIFieldType
        Me.txtEDIFieldNote.Value = Me.oSysEDIObject.EDIFieldNote
        Me.nmMatchColIdx.Value = Me.oSysEDIObject.MatchColIdx
        Me.ctDataType.Value = Me.oSysEDIObject.DataType
        Me.txtMTMatchSQL.Value = Me.oSysEDIObject.MTMatchSQL
        Me.txtFieldCvtScript.Value = Me.oSysEDIObject.FieldCvtScript
        Me.txtFieldDefValue.Value = Me.oSysEDIObject.FieldDefValue
        Me.ctMustFlag.Value = Me.oSysEDIObject.MustFlag

        Me.txtObjPropertyName.Value = Me.oSysEDIObject.ObjPropertyName
        Me.ctValidFlag.Value = Me.oSysEDIObject.ValidFlag
        Me.txtFieldName.Value = Me.oSysEDIObject.FieldName
    End Sub

    ''' <summary>
    ''' Copies the control values onto the object, field by field, as the reverse of ShowFrObj.
    ''' </summary>
    Private Sub SaveToObj()
        Me.oSysEDIObject.EDIObjFieldID = CInt(Me.nmEDIObjFieldID.Value)
        Me.oSysEDIObject.EDIObjectID = CInt(Me.nmEDIObjectID.Value)
        Me.oSysEDIObject.EDIFieldType = Me.ctEDIFieldType.Value
        Me.oSysEDIObject.EDIFieldNote = Me.txtEDIFieldNote.Value
        Me.oSysEDIObject.MatchColIdx = CInt(Me.nmMatchColIdx.Value)
        Me.oSysEDIObject.DataType = Me.ctDataType.Value
        Me.oSysEDIObject.MTMatchSQL = Me.txtMTMatchSQL.Value
        Me.oSysEDIObject.FieldCvtScript = Me.txtFieldCvtScript.Value
        Me.oSysEDIObject.FieldDefValue = Me.txtFieldDefValue.Value

        Me.oSysEDIObject.ObjPropertyName = Me.txtObjPropertyName.Value
        Me.oSysEDIObject.ValidFlag = Me.ctValidFlag.Value
        Me.oSysEDIObject.MustFlag = Me.ctMustFlag.Value
        Me.oSysEDIObject.FieldName = Me.txtFieldName.Value
    End Sub

End Class
