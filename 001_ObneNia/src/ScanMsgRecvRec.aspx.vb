' Shows one received message and marks it read. Page_Init sets m_bCheckLogin to True. On the first
' request the recipient row is loaded by ToPersonID, checked, stamped as read and saved, and only
' then is the message body loaded into the form. Postbacks do nothing beyond parsing the query.
Imports CalvoBex.CompConst
Imports CalvoBex.DBConst
Imports System.Web
Imports CalvoBex.MyString
Imports CalvoBex.CRVTool
Imports CalvoBex.Encrypt


Partial Public Class ScanMsgRecvRec
    Inherits WelraVio.SysPageBase
    Public strUrlBase As String
    Public lLoginType As Integer = 0

    Public lToPersonID As Integer = -1
    Public lMessageID As Integer = -1
    Public strUID As String = ""

    Public bSaveOK As Boolean = False

    Public oMsgMessage As New AWSvcMain.OAMessage
    Public oMsgTo As New AWSvcMain.OAMsgTo

    Private Sub Page_Init(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Init
        m_bCheckLogin = True
    End Sub
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Both IDs are parsed again on every request, so the -1 defaults only survive until this
        ' line.
        lToPersonID = CInt(G_objService.SB_MyVal(Request("ToPersonID")))
        lMessageID = CInt(G_objService.SB_MyVal(Request("MessageID")))
        strUID = G_objService.SB_MyTrim(Request("UID"))

        strUrlBase = HandleGetURLBase(G_objService, Request.Url.AbsoluteUri)

        lLoginType = GetLoginType(G_objService, strUID)

        If Page.IsPostBack = False Then

            oMsgMessage.SetService(G_objService)
            oMsgTo.SetService(G_objService)
            ' The row is used only if it loads, its ToPersonNo equals
            ' G_objService.LG_GetParaStr(101), and it belongs to the requested MessageID.
            ' Otherwise nothing is shown and nothing is marked read.
            If oMsgTo.LoadFromDB((lToPersonID)) = True AndAlso oMsgTo.ToPersonNo = G_objService.LG_GetParaStr(101) AndAlso oMsgTo.MessageID = lMessageID Then
                mtToPersonNo.Value = oMsgTo.ToPersonNo
                ' The flag is copied to the form before it is overwritten, so the page shows the
                ' state from before this visit.
                ctReadFlag.Value = oMsgTo.ReadFlag

                ' The read mark is saved before the message loads, so it is stored even when the
                ' message body fails to load.
                oMsgTo.ReadFlag = 1
                oMsgTo.ReadDate = Now()
                oMsgTo.SaveToDB()

                If oMsgMessage.LoadFromDB(lMessageID) = True Then
                    txtSubstract.Value = oMsgMessage.Substract
                    txtContent.Value = oMsgMessage.Content

                    mtMakingPersonNo.Value = oMsgMessage.MakingPersonNo
                    dtMakingDate.Value = oMsgMessage.MakingDate
                    dtValidFromDate.Value = oMsgMessage.ValidFromDate
                    dtValidToDate.Value = oMsgMessage.ValidToDate
                End If
            End If

        Else
        End If

    End Sub
End Class
