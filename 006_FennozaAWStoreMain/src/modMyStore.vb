''' <summary>
''' Sums stock quantities across the store-in, store-out and pre-out item tables. Each function adds
''' the caller's filter text through SB_AddSQLString and returns the first column as an Integer, or
''' 0 when no row comes back.
''' </summary>
Module modMyStore

    ''' <summary>
    ''' Sums the difference on each row, so in-and-out rows (10,3) and (5,5) give 7 + 0 = 7.
    ''' </summary>
    Public Function MyStoreQtyRest(ByVal strAttSQL As String) As Integer
        Dim objRec As ADODB.Recordset

        objRec = G_objService.DB_ExecSelectSQL(G_objService.SB_AddSQLString("Select Sum(ItInQty-ItOutQty) from MyStoreInItem", strAttSQL), False)
        If objRec.EOF = False Then
            ' Here and in the functions below, CInt raises an error when the total falls outside
            ' the Integer range. None of these functions has an error handler.
            MyStoreQtyRest = CInt(G_objService.SB_MyVal(objRec.Fields(0).Value))
        Else
            MyStoreQtyRest = 0
        End If

    End Function
    Public Function MyStoreQtyIn(ByVal strAttSQL As String) As Integer
        Dim objRec As ADODB.Recordset

        objRec = G_objService.DB_ExecSelectSQL(G_objService.SB_AddSQLString("Select Sum(ItInQty) from MyStoreInItem", strAttSQL), False)
        If objRec.EOF = False Then
            MyStoreQtyIn = CInt(G_objService.SB_MyVal(objRec.Fields(0).Value))
        Else
            MyStoreQtyIn = 0
        End If

    End Function
    Public Function MyStoreQtyOut(ByVal strAttSQL As String) As Integer
        Dim objRec As ADODB.Recordset

        objRec = G_objService.DB_ExecSelectSQL(G_objService.SB_AddSQLString("Select Sum(MyOutQty) from MyStoreOutItem", strAttSQL), False)
        If objRec.EOF = False Then
            MyStoreQtyOut = CInt(G_objService.SB_MyVal(objRec.Fields(0).Value))
        Else
            MyStoreQtyOut = 0
        End If

    End Function

    Public Function MyStoreQtyPreOutItem(ByVal strAttSQL As String) As Integer
        Dim objRec As ADODB.Recordset

        objRec = G_objService.DB_ExecSelectSQL(G_objService.SB_AddSQLString("Select Sum(OutPreItemQty) from WMSOutPreItem", strAttSQL), False)
        If objRec.EOF = False Then
            MyStoreQtyPreOutItem = CInt(G_objService.SB_MyVal(objRec.Fields(0).Value))
        Else
            MyStoreQtyPreOutItem = 0
        End If

    End Function

End Module
