' Lets a signed-in user reply to a message. Page_Load loads the original message by MessageID,
' prefills the subject with "Re:" on the first request, and keeps the original maker and related
' record ID. The click handler runs after Page_Load on the postback, saves a new message and then
' saves a recipient record pointing to it. Recipient saving depends on the message save
' succeeding, because it uses the new MessageID.
Imports AWDataDictSch.MTMaterialSchema
Imports AWDataDictSch.MTSupplierSchema
Imports AWDataDictSch.MTCustomerSchema
Imports Fennoza
Imports AWDataDictSch.MTConvCalSchema
Imports AWDataDictSch.MTContainerSchema
Imports AWDataDictSch.MTCargoReceiptSchema
Imports AWDataDictSch.MTVehicleSchema
Imports AWDataDictSch.MTVehiclecatSchema
Imports AWDataDictSch.MTInoutDtlSchema
Imports AWDataDictSch.OAPersonnelSchema
Imports AWDataDictSch.MTLocationSchema
Imports AWDataDictSch.MTMaterialLevelSchema
Imports AWDataDictSch.MTOldInOutReasonSchema
Imports AWDataDictSch.MTOperationPriceSchema
Imports Fennoza.AWSysScript


Imports Fennoza.SysInterface
Imports AWCRMSvcMain
Imports System
Imports System.Math
Imports AWSvcMain

Partial Public Class ScanMessageReplyRec
    Inherits WelraVio.SysPageBase

    Public lToPersonID As Integer = -1
    Public lMessageID As Integer = -1
    Public strUID As String = ""
    ''' <summary>
    ''' Holds the result of the last save step, so it is True only when both the message and its
    ''' recipient were saved.
    ''' </summary>
    Public bSaveOK As Boolean = False
    Public oMsgMessage As New AWSvcMain.OAMessage
    Public oMsgTo As New AWSvcMain.OAMsgTo
    ''' <summary>
    ''' Taken from the original message's MainID, so the reply stays tied to the same related
    ''' record.
    ''' </summary>
    Public lOBLID As Integer  '相关单据ID
    ''' <summary>
    ''' The original message's maker, so the reply goes back to the sender.
    ''' </summary>
    Private strToPersonNos As String = ""
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        Me.m_bCheckLogin = True
    End Sub

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' When MessageID is not above zero nothing is loaded, strToPersonNos stays empty and
        ' lOBLID stays 0.
        lMessageID = CInt(Me.G_objService.SB_MyVal(Request("MessageID")))
        strUID = Me.G_objService.SB_MyTrim(Request("UID"))
        Me.G_objService.Sys_WriteDebug("lToPersonID", strUID)
        Me.G_objService.Sys_WriteDebug("lMessageID", CStr(lMessageID))

        '加载数据
        If lMessageID > 0 Then
            Me.oMsgMessage.SetService(Me.G_objService)

            If oMsgMessage.LoadFromDB(lMessageID) = True Then
                '赋值
                If Not IsPostBack Then
                    txtSubstract.Value = "Re:" & oMsgMessage.Substract
                End If
                ' These are set on every load, including postbacks, because the click handler
                ' reads them after Page_Load.
                strToPersonNos = oMsgMessage.MakingPersonNo
                lOBLID = oMsgMessage.MainID
            Else
                m_strErrorMsg = "Load Data Error!" & oMsgMessage.ErrorMessage
                Me.Response.Write(oMsgMessage.ErrorMessage)
            End If
        Else

        End If

    End Sub


    Private Sub ImageButton1_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImageButton1.Click
        Me.oMsgMessage.SetService(Me.G_objService)
        ' Resets the object that Page_Load filled with the original message before the reply's
        ' fields are set on it.
        Me.oMsgMessage.ClearData(False)

        Me.oMsgMessage.MakingPersonNo = Me.G_objService.LG_GetParaStr(101)
        Me.oMsgMessage.MakingDate = Now
        Me.oMsgMessage.Substract = txtSubstract.Value
        Me.oMsgMessage.Content = txtContent.Value
        Me.oMsgMessage.MsgNote = txtMsgNote.Value
        '(20040620)相关单据ID
        Me.oMsgMessage.MainID = lOBLID

        ' MessageID must be available after this save, since the recipient record below is linked
        ' through it.
        bSaveOK = Me.oMsgMessage.SaveToDB()

        If bSaveOK = True Then
            Me.oMsgTo.SetService(Me.G_objService)
            Me.oMsgTo.ClearData(False)
            Me.oMsgTo.ToPersonNo = strToPersonNos
            Me.oMsgTo.MessageID = Me.oMsgMessage.MessageID
            bSaveOK = Me.oMsgTo.SaveToDB()
            If bSaveOK = True Then
                ' Content and notes are locked only once both records have been saved.
                Me.txtMsgNote.Locked = True
                Me.txtContent.Locked = True
            End If
        End If

    End Sub

End Class
