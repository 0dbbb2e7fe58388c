-- Items tabs of the notice record pages (CtlTabExt): a SysFormTab row for FormPageIndex 10010 (WMSInPreMainRec)
-- and 10110 (WMSOutPreMainRec), TabType 0: an iframe at TabURL, SysAllSubFormList.aspx, which takes FormIndex and the
-- Base64 AttSQL that CtlTabExt appends; @Para1@ is TabPara(0), the notice key. Form lists 3501-3502 (SysFormList +
-- SysDBField + SysListDetail, captions by DBFieldIndex): 3501 WMSInPreItem, 3502 WMSOutPreItem (key, cargo no, quantity)
INSERT INTO dbo.SysCaption (CaptionIndex,Caption0,Caption1) VALUES
    (98053501,N'预入库明细',N'Inbound Notice Items'),
    (98053502,N'预出库明细',N'Outbound Notice Items'),
    (9835001,N'明细ID','Item ID'),
    (9835002,N'货物编号','Cargo No'),
    (9835003,N'数量','Quantity'),
    (9835011,N'明细ID','Item ID'),
    (9835012,N'货物编号','Cargo No'),
    (9835013,N'数量','Quantity')
GO
SET IDENTITY_INSERT dbo.SysFormList ON
INSERT INTO dbo.SysFormList (FormListIndex,FormName,FormCaptionIdx,FrameIndex,FormType,Description,AllTable,TableRelation,WhereString,OrderByString,GroupByString,TotalCols,DoNewUpdate,PvValIndex,PvBitIndex,PreviligeFlag,PrvStatusFlag,FormScript) VALUES
    (3501,'WMSInPreItemTab',98053501,0,0,N'预入库明细 (WMSInPreMainRec.aspx tab)','WMSInPreItem','','','WMSInPreItem.InPreItemID','','',0,0,0,0,0,''),
    (3502,'WMSOutPreItemTab',98053502,0,0,N'预出库明细 (WMSOutPreMainRec.aspx tab)','WMSOutPreItem','','','WMSOutPreItem.OutPreItemID','','',0,0,0,0,0,'')
SET IDENTITY_INSERT dbo.SysFormList OFF
GO
SET IDENTITY_INSERT dbo.SysDBField ON
INSERT INTO dbo.SysDBField (DBFieldIndex,TableName,FieldName,FieldType,DataType,MstTypeIndex,SubTypeIndex,FieldNameAS) VALUES
    (9835001,'WMSInPreItem','InPreItemID',0,5,0,0,'InPreItemID'),
    (9835002,'WMSInPreItem','InPreItemCargoNo',0,2,0,0,'InPreItemCargoNo'),
    (9835003,'WMSInPreItem','InPreItemQty',0,3,0,0,'InPreItemQty'),
    (9835011,'WMSOutPreItem','OutPreItemID',0,5,0,0,'OutPreItemID'),
    (9835012,'WMSOutPreItem','OutPreItemCargoNo',0,2,0,0,'OutPreItemCargoNo'),
    (9835013,'WMSOutPreItem','OutPreItemQty',0,3,0,0,'OutPreItemQty')
SET IDENTITY_INSERT dbo.SysDBField OFF
GO
INSERT INTO dbo.SysListDetail (FormListIndex,DBFieldIndex,OrderIndex,Width,SQLOperator,DefaultSet,DeleteFlag,BracketLeft,BracketRight,ConditionType) VALUES
    (3501,9835001,1,0,0,'',0,0,0,0),
    (3501,9835002,2,1500,0,'',0,0,0,0),
    (3501,9835003,3,1000,0,'',0,0,0,0),
    (3502,9835011,1,0,0,'',0,0,0,0),
    (3502,9835012,2,1500,0,'',0,0,0,0),
    (3502,9835013,3,1000,0,'',0,0,0,0)
GO
INSERT INTO dbo.SysFormTab (ValidFlag,FormPageIndex,OrderIdx,FormListIndex,TabType,TabCaption,TabCapIdx,TabHeight,MatchIndex,AttSQL,TabURL,TabPara,PvValIndex,PvBitIndex,PrvShowFlag,PrvLockType) VALUES
    (1,10010,1,3501,0,N'预入库明细',0,0,0,' And WMSInPreItem.InPreMainID=@Para1@','SysAllSubFormList.aspx','',0,0,0,0),
    (1,10110,1,3502,0,N'预出库明细',0,0,0,' And WMSOutPreItem.OutPreMainID=@Para1@','SysAllSubFormList.aspx','',0,0,0,0)
GO
