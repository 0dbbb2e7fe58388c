' Three tests run SelveLio's CRM classes through save and load round trips against the test
' service. The customer test saves a customer first and then a contact that points at its number,
' and both records are read back into fresh objects. The two copy tests check that CopyFromDB
' followed by SaveToDB writes a new row under a new number and leaves the source row in place.
' Every object needs SetService before any database call.
Imports Xunit

' 007 SelveLio (CRM): a customer with a contact, saved and read back through the part's own classes.
Public Class SelveLioTests
    <Fact>
    Public Sub CustomerWithContactSavesAndLoadsBack()
        Dim o = TestDB.Service()
        Dim oBase As New SelveLio.CRMBase
        Assert.True(oBase.SetService(o))
        oBase.CRMBaseNameC = "测试客户"
        Assert.True(oBase.SaveToDB(), oBase.ErrorMessage)
        ' A non-empty CRMBaseNo after the save shows the save assigned the customer its number.
        Assert.NotEqual("", oBase.CRMBaseNo)

        Dim oContact As New SelveLio.CRMContact
        oContact.SetService(o)
        ' The contact is tied to its customer only through this number, so the customer has to be
        ' saved first.
        oContact.CRMBaseNo = oBase.CRMBaseNo
        oContact.ContactsNameC = "张三"
        oContact.Mobile = "13800000000"
        Assert.True(oContact.SaveToDB(), oContact.ErrorMessage)

        Dim oLoad As New SelveLio.CRMContact
        oLoad.SetService(o)
        ' The contact is loaded by the number its own save assigned, and the customer link then
        ' proves that CRMBaseNo was stored.
        Assert.True(oLoad.LoadFromDB(oContact.CRMContactNo), oLoad.ErrorMessage)
        Assert.Equal(oBase.CRMBaseNo, oLoad.CRMBaseNo)
        Assert.Equal("张三", oLoad.ContactsNameC)
        Dim oBaseLoad As New SelveLio.CRMBase
        oBaseLoad.SetService(o)
        Assert.True(oBaseLoad.LoadFromDB(oBase.CRMBaseNo), oBaseLoad.ErrorMessage)
        Assert.Equal("测试客户", oBaseLoad.CRMBaseNameC)
    End Sub

    ' An agreement deleted without a key removes its own row, and a copy of it saves under a new number.
    <Fact>
    Public Sub AgreementDeleteWithoutKeyAndCopyOfLoaded()
        Dim o = TestDB.Service()
        Dim oAgr As New SelveLio.CRMAgreement
        oAgr.SetService(o)
        oAgr.CRMAgreementName = "测试协议"
        Assert.True(oAgr.SaveToDB(), oAgr.ErrorMessage)
        Dim strNo As String = oAgr.CRMAgreementNo
        Dim oCopy As New SelveLio.CRMAgreement
        oCopy.SetService(o)
        ' CopyFromDB takes the source agreement's data into a separate object, and the save that
        ' follows is expected to insert a new row.
        Assert.True(oCopy.CopyFromDB(strNo), oCopy.ErrorMessage)
        Assert.True(oCopy.SaveToDB(), oCopy.ErrorMessage)
        Assert.NotEqual(strNo, oCopy.CRMAgreementNo)
        ' LoadFromDB with no key reloads the row for the number the object already holds, which is
        ' the copy's number here.
        Assert.True(oCopy.LoadFromDB(), oCopy.ErrorMessage)
        ' Delete with no key works on the held number, so only the copy's row should go.
        Assert.True(oCopy.Delete(), oCopy.ErrorMessage)
        Assert.Equal(0, o.DB_ExecSelectSQLTable("Select CRMAgreementNo From CRMAgreement Where CRMAgreementNo='" & oCopy.CRMAgreementNo & "'").Rows.Count)
        ' The source agreement's row still exists after the copy is deleted.
        Assert.Equal(1, o.DB_ExecSelectSQLTable("Select CRMAgreementNo From CRMAgreement Where CRMAgreementNo='" & strNo & "'").Rows.Count)
    End Sub

    ' A copy of the customer the object already holds saves under a new number.
    <Fact>
    Public Sub CopyOfLoadedCustomerSavesUnderNewNumber()
        Dim o = TestDB.Service()
        Dim oBase As New SelveLio.CRMBase
        oBase.SetService(o)
        oBase.CRMBaseNameC = "复制客户"
        Assert.True(oBase.SaveToDB(), oBase.ErrorMessage)
        Dim strNo As String = oBase.CRMBaseNo
        Assert.True(oBase.LoadFromDB(strNo), oBase.ErrorMessage)
        ' The object already holds the loaded customer, so copying the same number into it must
        ' still lead to an insert, not an update of the source.
        Assert.True(oBase.CopyFromDB(strNo))
        Assert.True(oBase.SaveToDB(), oBase.ErrorMessage)
        Assert.NotEqual(strNo, oBase.CRMBaseNo)
        ' Exactly one row still carries the original number, so the save did not overwrite it.
        Assert.Equal(1, o.DB_ExecSelectSQLTable("Select CRMBaseNo From CRMBase Where CRMBaseNo='" & strNo & "'").Rows.Count)
    End Sub
End Class
