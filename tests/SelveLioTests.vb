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
        Assert.NotEqual("", oBase.CRMBaseNo)

        Dim oContact As New SelveLio.CRMContact
        oContact.SetService(o)
        oContact.CRMBaseNo = oBase.CRMBaseNo
        oContact.ContactsNameC = "张三"
        oContact.Mobile = "13800000000"
        Assert.True(oContact.SaveToDB(), oContact.ErrorMessage)

        Dim oLoad As New SelveLio.CRMContact
        oLoad.SetService(o)
        Assert.True(oLoad.LoadFromDB(oContact.CRMContactNo), oLoad.ErrorMessage)
        Assert.Equal(oBase.CRMBaseNo, oLoad.CRMBaseNo)
        Assert.Equal("张三", oLoad.ContactsNameC)
        Dim oBaseLoad As New SelveLio.CRMBase
        oBaseLoad.SetService(o)
        Assert.True(oBaseLoad.LoadFromDB(oBase.CRMBaseNo), oBaseLoad.ErrorMessage)
        Assert.Equal("测试客户", oBaseLoad.CRMBaseNameC)
    End Sub
End Class
