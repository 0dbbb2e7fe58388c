' Extends the inherited account record with two database-backed operations: recomputing how much
' of an account's fees has been checked and saving the resulting check status, and looking up an
' exchange rate for a currency, date and department. Both run SQL through the shared G_objService
' and read only the first row of the returned recordset. The recalculation must load the record
' first and reports load or save failures through ErrorMessage.
Imports CalvoBex
Imports ADODB


Public Class SvcAccount
    Inherits LanleTec.SvcAccount

    ''' <summary>
    ''' Holds the text of the last load or save failure. It is not cleared on success or when the id
    ''' is rejected, so read it only after a False result.
    ''' </summary>
    Public ReadOnly Property ErrorMessage As String
        Get
            Return strErrorMsg
        End Get
    End Property

    Private strErrorMsg As String

    Public Function MakeReCalculateCheckAmount(ByVal lMyAccID As Integer) As Boolean
        MakeReCalculateCheckAmount = False


        If lMyAccID <= 0 Then
            Exit Function
        End If

        Dim recMydata As Recordset
        Dim strSQL As String

        Try

            If MyBase.LoadFromDB(lMyAccID) = True Then
                strSQL = ""

                strSQL = "select isNull(SUM(FeeAmount),0) as Fee from SvcCheckNoteDetail where SvcCheckNoteDetail.AccountID =" & lMyAccID

                recMydata = G_objService.DB_ExecSelectSQL(strSQL, False)

                If recMydata.EOF = False Then
                    Me.CheckAmount = G_objService.SB_MyVal(recMydata.Fields("Fee").Value)
                End If

                recMydata.Close()

                ' The summed checked fees pick the status. A total of 0 resets to NoCheck with a
                ' placeholder date and a blank person. A total equal to TotalFeeAmount gives
                ' AllCheck. Anything else gives SiteCheck, for example 200 checked of 500. Both
                ' checked states stamp the current time and the string of parameter 101.
                If Me.CheckAmount = 0 Then
                    Me.CheckFlag = SvcAccount.CheckType.NoCheck
                    CheckDate = CDate("1900-01-01")
                    CheckPersonNo = ""

                ElseIf Me.CheckAmount = TotalFeeAmount Then
                    Me.CheckFlag = SvcAccount.CheckType.AllCheck

                    CheckDate = Now()
                    CheckPersonNo = G_objService.LG_GetParaStr(101)


                Else
                    Me.CheckFlag = SvcAccount.CheckType.SiteCheck

                    CheckDate = Now()
                    CheckPersonNo = G_objService.LG_GetParaStr(101)

                End If


                If MyBase.SaveToDB() = False Then
                    Me.strErrorMsg = "SvcAccount保存出错 " & MyBase.ErrorMessage
                    G_objService.Sys_WriteDebug("AWFinMain.SvcAccount.MakeReCalculate", strErrorMsg)
                Else
                    MakeReCalculateCheckAmount = True
                End If

            Else
                Me.strErrorMsg = "SvcAccount加载出错 " & MyBase.ErrorMessage
                G_objService.Sys_WriteDebug("AWFinMain.SvcAccount.MakeReCalculate", strErrorMsg)
            End If

        Catch ex As Exception

            Throw ex
        End Try


    End Function

    Public Function MakeGetExchRate(ByVal lMyCurrencyType As Integer, ByVal dtMyDate As Date, _
        ByVal strMyDepartment As String, Optional ByVal strMyAttSQL As String = "") As Decimal


        Dim lValue As Decimal
        lValue = 1

        If strMyDepartment.Trim.Length = 0 Then
            strMyDepartment = G_objService.LG_GetParaStr(100)
        End If


        MakeGetExchRate = lValue

        ' Rates are selected with CurrInit=0, so currency type 0 returns the default 1 without a
        ' query. An empty department has already been replaced by parameter 100 at this point.
        If lMyCurrencyType = 0 Then
            Exit Function
        End If

        '取汇率
        Dim recExch As Recordset
        Dim strSQL As String

        strSQL = ""

        strSQL = "select top 1 TsExchRate.ExchRate from TsExchRate "
        strSQL = strSQL & " where TsExchRate.CurrInit=0 and TsExchRate.CurrTo =" & lMyCurrencyType _
            & " and TsExchRate.ExchDate <='" & Format(dtMyDate, "yyyy-MM-dd HH:mm:ss") & "'"

        If G_objService.DB_GetSystemValue(15000) = 1 Then
            strSQL = strSQL & " and TsExchRate.DepartmentNo ='" & G_objService.SB_FormatSQLString(strMyDepartment) & "'"
        End If

        ' Descending date with top 1 takes the latest rate dated at or before dtMyDate, time of
        ' day included. For example, with 6.9 on day 1 and 7.1 on day 15, a request for day 10
        ' yields 6.9. When no row matches, the result stays 1.
        strSQL = strSQL & " order by TsExchRate.ExchDate desc"

        recExch = G_objService.DB_ExecSelectSQL(strSQL, False)

        If recExch.EOF = False Then
            lValue = CDec(G_objService.SB_MyVal(recExch.Fields("ExchRate").Value))
        End If

        recExch.Close()

        Return lValue
    End Function

End Class
