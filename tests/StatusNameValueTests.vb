Imports Xunit
Imports CalvoBex.SysConst

' The status names a page or composite sets on, or compares with, another class's new object carry the value that
' class gives a new object (its insert branch), so the page's or composite's new-object branch runs.
Public Class StatusNameValueTests
    <Fact>
    Public Sub NamesUsedOnOtherClassesNewObjectsCarryTheirNewValue()
        Assert.Equal(SysObjStatusConstants.INIT, New Fennoza.AWWMSMain.WMSInPreItem().ObjStatus)               ' WMSInPreMainRecNew
        Assert.Equal(SysObjStatusConstants.EditSaved, New Fennoza.AWWMSMain.WMSOutPreItem().ObjStatus)         ' WMSOutPreMainRecNew
        Assert.Equal(SysObjStatusConstants.SYS_OBJ_STATUS_CONSTANT_UNDEFINE, New Fennoza.AWWMSMain.WMSPallet().ObjStatus) ' WMSPalletRec
        Assert.Equal(SysObjStatusConstants.SysObjStatus_Idle, New AWSvcMain.SvcOrderPic().ObjStatus)           ' SvcOrderSubPic
        Assert.Equal(SysObjStatusConstants.NewObject, New AWSvcMain.MTFeeGroup().ObjStatus)                    ' MTFeeGroupTMS
        Assert.Equal(SysObjStatusConstants.SOS_NEW, New Fennoza.AWSysPrevlige.MTDepartment().ObjStatus)        ' MTDepartment
        Assert.Equal(SysObjStatusConstants.SysObjStatusDel, New Fennoza.AWConManage.ConCBImEx().objStatus)     ' ConCBImEx/ConCBMain: new branch
        Dim oOrderBill As New LanleTec.SvcOrderBill
        oOrderBill.ClearData()
        Assert.Equal(SysObjStatusConstants.MO_statusEmpty, oOrderBill.ObjStatus)                              ' SvcCBWholeBill
    End Sub
End Class
