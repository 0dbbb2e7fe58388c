' Saves an EDI object and one field mapping under the same ObjectNo, then loads each into a fresh
' instance by that number and checks the stored values.
Imports Xunit

' 019 CalraTix: a B2C EDI object and its field mapping, saved and read back through the part's own classes.
Public Class CalraTixTests
    <Fact>
    Public Sub EdiObjectWithFieldSavesAndLoadsBack()
        Dim o = TestDB.Service()
        Dim oObj As New CalraTix.SvcB2C.B2CEDIObject
        Assert.True(oObj.SetService(o))
        oObj.ObjectNo = "9101"
        oObj.RowStart = 3
        oObj.ExcleType = 2
        Assert.True(oObj.SaveToDB(), oObj.ErrorMessage)
        Dim oField As New CalraTix.SvcB2C.B2CEDIObjField
        oField.SetService(o)
        ' The field is tied to its object only by ObjectNo, which both LoadFromDB calls also take.
        oField.ObjectNo = "9101"
        oField.DBFieldIndex = 12
        oField.ColIndex = 4
        Assert.True(oField.SaveToDB(), oField.ErrorMessage)

        Dim oLoad As New CalraTix.SvcB2C.B2CEDIObject
        oLoad.SetService(o)
        Assert.True(oLoad.LoadFromDB("9101"), oLoad.ErrorMessage)
        Assert.Equal(3, oLoad.RowStart)
        Assert.Equal(2, oLoad.ExcleType)
        Dim oFieldLoad As New CalraTix.SvcB2C.B2CEDIObjField
        oFieldLoad.SetService(o)
        Assert.True(oFieldLoad.LoadFromDB("9101"), oFieldLoad.ErrorMessage)
        Assert.Equal(12, oFieldLoad.DBFieldIndex)
        Assert.Equal(4, oFieldLoad.ColIndex)
    End Sub
End Class
