-- Rows the jobs of the menu's pages need (see the page named on each row).

-- SysCaption: SetPrvMenu, SetPrvOP and SetPrvFin show a privilege bit as 否 (0) or 是 (1).
INSERT INTO dbo.SysCaption (CaptionIndex,Caption0,Caption1) VALUES
    (50261408,N'否','No'),
    (50261409,N'是','Yes')
GO

-- SysMenuTree: the menu of SysMenuFolder/SysMenuItem as the tree SetPrvMenu lists (tree 1; level 1 the folders, level 2
-- their items, TreeItemNo folder-item so that they sort under their folder), with the same privilege bits.
INSERT INTO dbo.SysMenuTree (TreeItemNo,ItemName,SubLevel,ItemMstType,PvValIndex,PvBitIndex,ValidFlag,OrderIndex,FatherNo,ItemURL,PrvShowFlag) VALUES
    ('10',N'基础资料',1,1,1,1,1,1,'','',0),
    ('10-1001',N'员工',2,1,2,0,1,1,'10','../SysForm/SysAllSubFormList.aspx?FormIndex=1001',0),
    ('20',N'仓储管理',1,1,1,2,1,2,'','',0),
    ('20-1011',N'入库单',2,1,2,1,1,2,'20','../SysForm/SysAllSubFormList.aspx?FormIndex=1011',0),
    ('20-1012',N'出库单',2,1,2,2,1,3,'20','../SysForm/SysAllSubFormList.aspx?FormIndex=1012',0),
    ('20-1013',N'条码订单',2,1,2,3,1,4,'20','../SysForm/SysAllSubFormList.aspx?FormIndex=1013',0),
    ('20-1101',N'新建条码订单',2,1,2,8,1,10,'20','../SysForm/BCOrderRec.aspx',0),
    ('90',N'系统管理',1,1,1,3,1,3,'','',0),
    ('90-1091',N'系统设定',2,1,2,4,1,5,'90','../SysForm/SysAllSubFormList.aspx?FormIndex=1091',0),
    ('90-1092',N'标题',2,1,2,5,1,6,'90','../SysForm/SysAllSubFormList.aspx?FormIndex=1092',0),
    ('90-1093',N'常量',2,1,2,6,1,7,'90','../SysForm/SysAllSubFormList.aspx?FormIndex=1093',0),
    ('90-1094',N'流水号',2,1,2,7,1,8,'90','../SysForm/SysAllSubFormList.aspx?FormIndex=1094',0)
GO

-- SysEDIOpMTType: TMSOrderRec's BtnOrderPush (method TMS.SetOrderbill) posts the order to the receiving system, here a
-- listener on 127.0.0.1:18087 (as 032's courier hosts in DB.Config).
INSERT INTO dbo.SysEDIOpMTType (EDIOpTypeIdx,EDIOpTypeName,EDIOpMethod,MTInOutType,MTSendURL,MTSendParaData,ValidFlag,MakingDate,MakingPersonNo) VALUES
    (1300,N'运输订单推送','TMS.SetOrderbill',1,'http://127.0.0.1:18087/','Select OrderBillID,OrderBillCode From SvcOrderBill Where OrderBillID=@KeyID',1,GETDATE(),'admin')
GO

-- SysPrtFile 2327: TMSOrderPickUpNotice's print template (A4, the page writes its own texts and picture).
SET IDENTITY_INSERT dbo.SysPrtFile ON
INSERT INTO dbo.SysPrtFile (SysPrtFileID,EditFlag,TempletIdx,OrderIdx,FileName,InnerName,MakingDate,MakingPersonNo,TempletData) VALUES
    (2327,0,510,1,N'提货通知',N'TMSOrderPickUpNotice',GETDATE(),'admin','<XMLPrint><Templet><TempletInfo InnerName="TMSOrderPickUpNotice" PaperLen="2970" PaperWid="2100"/></Templet></XMLPrint>')
SET IDENTITY_INSERT dbo.SysPrtFile OFF
GO
