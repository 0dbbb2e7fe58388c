' Links expense accounts to invoices and, when a split account already sits on a check note, adds
' the matching check-note detail row. Both routines load their object first. At the first failed
' step they write a message into m_LastError and return False, and ErrorMessage hands that message
' to the caller. AddAccItemToVerfiyInvoice ends by recalculating the invoice, so its result is the
' result of that recalculation.
Partial Public Class SvcInvoiceBase
    ' Message of the last failed check or step of this class.
    Protected m_LastError As String = ""

    ''' <summary>
    ''' Shadows hides the base class's ErrorMessage only when the object is reached through a
    ''' SvcInvoiceBase reference. Through a base-type reference the caller reads the base message
    ''' instead of m_LastError.
    ''' </summary>
    Public Shadows ReadOnly Property ErrorMessage() As String
        Get
            Return m_LastError
        End Get
    End Property

    ''' <summary>
    ''' Links account lMyAccountID to invoice lMyInvoiceID the way RecalculateVerfiyInvoice reads
    ''' them (SvcOrderFee.InvoiceID for InnerType 170, a SvcAccInvReal row otherwise), then
    ''' recalculates the invoice.
    ''' </summary>
    Public Function AddAccItemToVerfiyInvoice(ByVal lMyInvoiceID As Integer, ByVal lMyAccountID As Integer) As Boolean
        ' Loading comes first because the form of the link depends on the loaded InnerType.
        If MyBase.LoadFromDB(lMyInvoiceID) = False Then
            m_LastError = "发票数据加载失败！"
            Return False
        End If
        If MyBase.InnerType = 170 Then
            Dim cmdUpd As New ADODB.Command
            cmdUpd.ActiveConnection = G_objService.DBConnection
            cmdUpd.CommandText = "Update SvcOrderFee Set InvoiceID=? Where AccountID=?"
            ' ADO parameters here are positional, so the append order must match the two ? marks,
            ' InvoiceID first.
            cmdUpd.Parameters.Append(cmdUpd.CreateParameter("InvoiceID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lMyInvoiceID))
            cmdUpd.Parameters.Append(cmdUpd.CreateParameter("AccountID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lMyAccountID))
            cmdUpd.Execute()
        Else
            Dim SVR As New SvcAccInvReal
            SVR.SetService(Me.G_objService)
            SVR.InvoiceId = lMyInvoiceID
            SVR.AccountId = lMyAccountID
            SVR.MakingDate = Now()
            SVR.MakingPersonNo = Me.G_objService.LG_GetParaStr(101)
            ' The relation row's own error message is passed on unchanged.
            If Not SVR.SaveToDB() Then
                m_LastError = SVR.ErrorMessage
                Return False
            End If
        End If
        Return RecalculateVerfiyInvoice(lMyInvoiceID)
    End Function

    '拆分费用时, 原费用已进对账单(lType 0: CheckNoteID, 1: CheckNoteID2)的, 拆出的费用也生成对账单明细
    Private Function makechekNoteID(ByVal lMyaccID As Integer, ByVal lmyNewaccID As Integer, ByVal lType As Integer) As Boolean
        ' When the new account is the original one there is no split, so nothing is added and the
        ' call succeeds.
        If lMyaccID = lmyNewaccID Then Return True
        Dim objAcc As New LanleTec.SvcAccount
        objAcc.SetService(G_objService)
        If Not objAcc.LoadFromDB(lmyNewaccID) Then
            m_LastError = "费用数据加载失败！"
            Return False
        End If
        ' lType 0 reads CheckNoteID; any other value reads CheckNoteID2.
        Dim lCheckNoteID As Integer = If(lType = 0, objAcc.CheckNoteID, objAcc.CheckNoteID2)
        ' A note ID of 0 or below means the account is on no check note, which counts as success
        ' with nothing written.
        If lCheckNoteID <= 0 Then Return True
        Dim objDetail As New SvcCheckNoteDetail
        objDetail.SetService(G_objService)
        objDetail.CheckNoteID = lCheckNoteID
        objDetail.AccountID = lmyNewaccID
        objDetail.CurrencyType = objAcc.CurrencyType
        objDetail.ExchRate = objAcc.ExchangeRate
        objDetail.FeeAmount = objAcc.TotalFeeAmount
        objDetail.MakingDate = Now()
        objDetail.MakingPersonNo = G_objService.LG_GetParaStr(101)
        If Not objDetail.SaveToDB() Then
            m_LastError = "明细数据保存失败！"
            Return False
        End If
        Return True
    End Function
End Class
