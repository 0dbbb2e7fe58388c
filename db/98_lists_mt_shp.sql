-- Form lists (CtlListView FormIndex 3201-3299) of the MT and message pages whose markup lost their FormIndex: SysFormList
-- + SysDBField + SysListDetail, with the table of each page's filter and the key it reads back (column captions by DBFieldIndex)
-- 3201: SvcOrderPic, the attachments of an order/house bill/outbound bill (MTSubListAttach; record page SvcOrderSubPic);
-- 3202: MTLocation, the locations of a warehouse (MTWareHouse; record page MTLocationRec by LocationNo);
-- 3203: MsgToPerson, the recipients of a message (MessageSendRec CtlListView1; SvcSysOperate's MsgSendDelUser takes their ToPersonID)
INSERT INTO dbo.SysCaption (CaptionIndex,Caption0,Caption1) VALUES
    (97053201,N'附件',N'Attachments'),
    (97053202,N'库位信息',N'Locations'),
    (97053203,N'收件人',N'Recipients'),
    (9732001,N'附件ID','Attachment ID'),
    (9732002,N'文件名','File Name'),
    (9732003,N'单证','Document'),
    (9732004,N'备注','Note'),
    (9732005,N'上传人','Uploaded By'),
    (9732006,N'上传日期','Upload Date'),
    (9732011,N'库位','Location'),
    (9732012,N'库位名称','Location Name'),
    (9732021,N'收件ID','Recipient ID'),
    (9732022,N'收件人','Recipient')
GO
SET IDENTITY_INSERT dbo.SysFormList ON
INSERT INTO dbo.SysFormList (FormListIndex,FormName,FormCaptionIdx,FrameIndex,FormType,Description,AllTable,TableRelation,WhereString,OrderByString,GroupByString,TotalCols,DoNewUpdate,PvValIndex,PvBitIndex,PreviligeFlag,PrvStatusFlag,FormScript) VALUES
    (3201,'MTSubListAttachList',97053201,0,0,N'附件 (MTSubListAttach.aspx)','SvcOrderPic','','','SvcOrderPic.OrderPicID','','',0,0,0,0,0,''),
    (3202,'MTWareHouseLocation',97053202,0,0,N'库位信息 (MTWareHouse.aspx)','MTLocation','','','MTLocation.LocationNo','','',0,0,0,0,0,''),
    (3203,'MessageSendRecTo',97053203,0,0,N'收件人 (MessageSendRec.aspx)','MsgToPerson,MsgMessage','MsgToPerson.MessageID=MsgMessage.MessageID','','MsgToPerson.ToPersonID','','',0,0,0,0,0,'')
SET IDENTITY_INSERT dbo.SysFormList OFF
GO
SET IDENTITY_INSERT dbo.SysDBField ON
INSERT INTO dbo.SysDBField (DBFieldIndex,TableName,FieldName,FieldType,DataType,MstTypeIndex,SubTypeIndex,FieldNameAS) VALUES
    (9732001,'SvcOrderPic','OrderPicID',0,5,0,0,'OrderPicID'),
    (9732002,'SvcOrderPic','PicFileName',0,2,0,0,'PicFileName'),
    (9732003,'SvcOrderPic','PicDocumentNo',0,2,0,0,'PicDocumentNo'),
    (9732004,'SvcOrderPic','PicNote',0,2,0,0,'PicNote'),
    (9732005,'SvcOrderPic','MakingPersonNo',0,2,0,0,'MakingPersonNo'),
    (9732006,'SvcOrderPic','MakingDate',0,4,0,0,'MakingDate'),
    (9732011,'MTLocation','LocationNo',0,2,0,0,'LocationNo'),
    (9732012,'MTLocation','LocationNameC',0,2,0,0,'LocationNameC'),
    (9732021,'MsgToPerson','ToPersonID',0,5,0,0,'ToPersonID'),
    (9732022,'MsgToPerson','ToPersonNo',0,2,0,0,'ToPersonNo')
SET IDENTITY_INSERT dbo.SysDBField OFF
GO
INSERT INTO dbo.SysListDetail (FormListIndex,DBFieldIndex,OrderIndex,Width,SQLOperator,DefaultSet,DeleteFlag,BracketLeft,BracketRight,ConditionType) VALUES
    (3201,9732001,1,0,0,'',0,0,0,0),
    (3201,9732002,2,2400,0,'',0,0,0,0),
    (3201,9732003,3,1200,0,'',0,0,0,0),
    (3201,9732004,4,2000,0,'',0,0,0,0),
    (3201,9732005,5,1200,0,'',0,0,0,0),
    (3201,9732006,6,1500,0,'',0,0,0,0),
    (3202,9732011,1,1200,0,'',0,0,0,0),
    (3202,9732012,2,2000,0,'',0,0,0,0),
    (3203,9732021,1,0,0,'',0,0,0,0),
    (3203,9732022,2,1500,0,'',0,0,0,0)
GO
