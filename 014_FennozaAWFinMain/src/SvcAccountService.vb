' Evaluates account flag conditions and sets, clears or copies the confirm and red-flag stamps on
' SvcAccount objects. CheckAccItem treats its argument as a bit set and returns True as soon as
' any one selected condition holds for the account. The Set methods either copy the flag, date and
' person fields from acc to copyTo, or set or clear them on acc. When setting, they use the
' current time and a person number read from the instance's own SysServer.
Imports LanleTec

Public Class SvcAccountService

    Sub New()

    End Sub

    ''' <summary>
    ''' Each instance builds its own SysServer. In this class it is used only to read the person
    ''' number when setting a flag.
    ''' </summary>
    Protected Property G_objService As CalvoBex.SysServer = New CalvoBex.SysServer

    Public Enum AccCheckItem As Long
        None = -1

        ConfirmFlag0 = 1
        ConfirmFlag1 = 2
        CheckFlag0 = 4
        CheckFlag1 = 8
        PrintFlag0 = 16
        PrintFlag1 = 32
        FinOverFlag0 = 64
        FinOverFlag1 = 128
        FinCloseFlag0 = 256
        FinCloseFlag1 = 512
        OverFlag0 = 1024
        OverFlag1 = 2048
        OverFlag2 = 4096
        PayFlag0 = 8192
        PayFlag1 = 16384
        RedFlag0 = 32768
        RedFlag1 = 65536
        AccProFlag0 = 131072
        AccProFlag1 = 262144

        FatherIDNotExists = 524288
        FatherIDExists = 1048576

        AccProState0 = 2097152
        AccProState1 = 4194304

        AccVoucherIDNotExists = 8388608
        AccVoucherIDExists = 16777216

        StatementFlag0 = 33554432
        StatementFlag1 = 67108864

        SuperChangeFlag0 = 134217728
        SuperChangeFlag1 = 268435456

        ProfitShareFlag0 = 536870912
        ProfitShareFlag1 = 1073741824

        AccChkType0 = 2147483648
        AccChkType1 = 4294967296

        CheckAmountNotExists = 8589934592
        CheckAmountExists = 17179869184

        FeeConfirmCodeNotExists = 34359738368
        FeeConfirmCodeExists = 68719476736

        AccOutVoucherIDNotExists = 137438953472
        AccOutVoucherIDExists = 274877906944

        AccumulatedIDNotExists = 549755813888
        AccumulatedIDExists = 1099511627776

        ProfitShareExportFlag0 = 2199023255552
        ProfitShareExportFlag1 = 4398046511104

        PrintPreFlag0 = 8796093022208
        PrintPreFlag1 = 17592186044416

        SplitFlag0 = 35184372088832
        SplitFlag1 = 70368744177664

        ProfitSharedFeeFlag0 = 140737488355328
        ProfitSharedFeeFlag1 = 281474976710656

        PayFlag2 = 562949953421312

        StatementFlag2 = 1125899906842624

        AdjustFlag0 = 2251799813685248
        AdjustFlag1 = 4503599627370496
    End Enum

    ''' <summary>
    ''' The selected bits are combined as OR. For items = ConfirmFlag1 Or PayFlag0 (2 + 8192 = 8194)
    ''' and an account with ConfirmFlag 0 and PayFlag 0, the ConfirmFlag1 test fails and the
    ''' PayFlag0 test returns True. StatementFlag, AccProFlag, SuperChangeFlag and PrintPreFlag bits
    ''' return True without reading the account. Bits that have no test here, such as
    ''' FatherIDExists, never contribute, so a set of only those bits returns False.
    ''' </summary>
    Public Function CheckAccItem(items As AccCheckItem, acc As SvcAccount) As Boolean

        If IsNothing(acc) Then Return False

        ' None is -1, which has every bit set. Without this return it would match the first
        ' condition that holds.
        If items = AccCheckItem.None Then Return False

        If (AccCheckItem.ConfirmFlag0 And items) <> 0 AndAlso acc.ConfirmFlag = 0 Then Return True

        If (AccCheckItem.ConfirmFlag1 And items) <> 0 AndAlso acc.ConfirmFlag = 1 Then Return True

        If (AccCheckItem.CheckFlag0 And items) <> 0 AndAlso acc.CheckFlag = 0 Then Return True

        If (AccCheckItem.CheckFlag1 And items) <> 0 AndAlso acc.CheckFlag = 1 Then Return True


        If (AccCheckItem.PayFlag0 And items) <> 0 AndAlso acc.PayFlag = 0 Then Return True

        If (AccCheckItem.PayFlag1 And items) <> 0 AndAlso acc.PayFlag = 1 Then Return True
        If (AccCheckItem.PayFlag2 And items) <> 0 AndAlso acc.PayFlag = 2 Then Return True



        If (AccCheckItem.StatementFlag0 And items) <> 0 Then Return True

        If (AccCheckItem.StatementFlag1 And items) <> 0 Then Return True
        If (AccCheckItem.StatementFlag2 And items) <> 0 Then Return True


        If (AccCheckItem.PrintFlag0 And items) <> 0 AndAlso acc.PrintFlag = 0 Then Return True

        If (AccCheckItem.PrintFlag1 And items) <> 0 AndAlso acc.PrintFlag = 1 Then Return True

        If (AccCheckItem.OverFlag0 And items) <> 0 AndAlso acc.OverFlag = 0 Then Return True

        If (AccCheckItem.OverFlag1 And items) <> 0 AndAlso acc.OverFlag = 1 Then Return True
        If (AccCheckItem.OverFlag2 And items) <> 0 AndAlso acc.OverFlag = 2 Then Return True


        If (AccCheckItem.RedFlag0 And items) <> 0 AndAlso acc.RedFlag = 0 Then Return True
        If (AccCheckItem.RedFlag1 And items) <> 0 AndAlso acc.RedFlag = 1 Then Return True

        If (AccCheckItem.AccProFlag0 And items) <> 0 Then Return True
        If (AccCheckItem.AccProFlag1 And items) <> 0 Then Return True


        If (AccCheckItem.SuperChangeFlag0 And items) <> 0 Then Return True
        If (AccCheckItem.SuperChangeFlag1 And items) <> 0 Then Return True

        If (AccCheckItem.PrintPreFlag0 And items) <> 0 Then Return True
        If (AccCheckItem.PrintPreFlag1 And items) <> 0 Then Return True

        If (AccCheckItem.FinOverFlag0 And items) <> 0 AndAlso acc.FinOverFlag = 0 Then Return True
        If (AccCheckItem.FinOverFlag1 And items) <> 0 AndAlso acc.FinOverFlag = 1 Then Return True

        If (AccCheckItem.FinCloseFlag0 And items) <> 0 AndAlso acc.FinCloseFlag = 0 Then Return True
        If (AccCheckItem.FinCloseFlag1 And items) <> 0 AndAlso acc.FinCloseFlag = 1 Then Return True

        ' A CheckAmount of zero counts as not existing, and any non-zero amount counts as
        ' existing.
        If (AccCheckItem.CheckAmountNotExists And items) <> 0 AndAlso acc.CheckAmount = 0 Then Return True
        If (AccCheckItem.CheckAmountExists And items) <> 0 AndAlso acc.CheckAmount <> 0 Then Return True


        ' An AccVoucherID that is Nothing, empty or "-1" counts as absent. The next line tests the
        ' exact opposite.
        If (AccCheckItem.AccVoucherIDNotExists And items) <> 0 AndAlso (String.IsNullOrEmpty(acc.AccVoucherID) OrElse "-1".Equals(acc.AccVoucherID)) Then Return True
        If (AccCheckItem.AccVoucherIDExists And items) <> 0 AndAlso (Not String.IsNullOrEmpty(acc.AccVoucherID) AndAlso Not "-1".Equals(acc.AccVoucherID)) Then Return True

        Return False
    End Function

    ''' <summary>
    ''' When copyTo is given, the three confirm fields are copied from acc to copyTo, clear is
    ''' ignored and acc is unchanged. Otherwise clearing sets flag 0, the base date and an empty
    ''' person, and setting sets flag 1, the current time and the person parameter.
    ''' </summary>
    Public Sub SetConfirmFlag(clear As Boolean, acc As SvcAccount, copyTo As SvcAccount)
        If IsNothing(acc) Then Return

        If Not IsNothing(copyTo) Then
            copyTo.ConfirmFlag = acc.ConfirmFlag
            copyTo.ConfirmDate = acc.ConfirmDate
            copyTo.ConfirmPersonNo = acc.ConfirmPersonNo
        Else
            If clear Then
                acc.ConfirmFlag = 0
                acc.ConfirmDate = New Date(1900, 1, 1)
                acc.ConfirmPersonNo = String.Empty
            Else
                acc.ConfirmFlag = 1
                acc.ConfirmDate = Date.Now
                ' The person number is read from this instance's SysServer parameters.
                acc.ConfirmPersonNo = G_objService.LG_GetParaStr(101)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Passes Nothing as copyTo, so this overload always sets or clears the red stamp on acc
    ''' itself.
    ''' </summary>
    Public Sub SetRedFlag(clear As Boolean, acc As SvcAccount)
        SetRedFlag(clear, acc, Nothing)
    End Sub

    ''' <summary>
    ''' Follows the same copy-or-stamp rules as SetConfirmFlag, applied to RedFlag, RedDate and
    ''' RedPersonNo.
    ''' </summary>
    Public Sub SetRedFlag(clear As Boolean, acc As SvcAccount, copyTo As SvcAccount)
        If IsNothing(acc) Then Return

        If Not IsNothing(copyTo) Then
            copyTo.RedFlag = acc.RedFlag
            copyTo.RedDate = acc.RedDate
            copyTo.RedPersonNo = acc.RedPersonNo
        Else
            If clear Then
                acc.RedFlag = 0
                acc.RedDate = New Date(1900, 1, 1)
                acc.RedPersonNo = String.Empty
            Else
                acc.RedFlag = 1
                acc.RedDate = Date.Now
                acc.RedPersonNo = G_objService.LG_GetParaStr(101)
            End If
        End If

    End Sub

End Class
