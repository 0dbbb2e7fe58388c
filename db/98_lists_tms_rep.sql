-- Form lists (CtlListView FormIndex 3301-3399) of the user-group setting pages whose markup lost their FormIndex:
-- SysFormList + SysDBField + SysListDetail, with the tables of each page's filter and the key SvcSysOperate reads back
-- from the chosen rows (PrveUserGrpDelControl/AddControl, PrveUserGrpDelOther/AddOther); column captions by DBFieldIndex
INSERT INTO dbo.SysCaption (CaptionIndex,Caption0,Caption1) VALUES
    (98033001,N'用户组控件权限','Group Control Locks'),
    (98033002,N'控件权限项','Control Lock Items'),
    (98033003,N'用户组其他权限','Group Other Rights'),
    (98033004,N'其他权限项','Other Right Items'),
    (9833001,N'控件权限ID','Control Lock ID'),
    (9833002,N'表单','Form List'),
    (9833003,N'控件','Control'),
    (9833004,N'锁定类型','Lock Type'),
    (9833005,N'描述','Description'),
    (9833006,N'控件权限项ID','Control Item ID'),
    (9833007,N'表单','Form List'),
    (9833008,N'控件','Control'),
    (9833009,N'描述','Description'),
    (9833010,N'权限明细ID','Right Detail ID'),
    (9833011,N'权限项','Right Item'),
    (9833012,N'关系','Relation'),
    (9833013,N'值','Value'),
    (9833014,N'权限项ID','Right Item ID')
GO
SET IDENTITY_INSERT dbo.SysFormList ON
INSERT INTO dbo.SysFormList (FormListIndex,FormName,FormCaptionIdx,FrameIndex,FormType,Description,AllTable,TableRelation,WhereString,OrderByString,GroupByString,TotalCols,DoNewUpdate,PvValIndex,PvBitIndex,PreviligeFlag,PrvStatusFlag,FormScript) VALUES
    (3301,'SysUserGroupControlSetList',98033001,0,0,N'用户组控件权限 (SysUserGroupControlSet.aspx)','SysPrvControl','','','SysPrvControl.PrvControlID','','',0,0,0,0,0,''),
    (3302,'SysUserGroupControlSetItem',98033002,0,0,N'控件权限项 (SysUserGroupControlSet.aspx)','SysPrvControlItem','','','SysPrvControlItem.PrvControlItemID','','',0,0,0,0,0,''),
    (3303,'SysUserGroupOtherSetList',98033003,0,0,N'用户组其他权限 (SysUserGroupOtherSet.aspx, SysUserGroupOtherSetRec.aspx)','SysPrvAllItem,SysPrvAllDetail','SysPrvAllItem.PrvAllItemID=SysPrvAllDetail.PrvAllItemID','','SysPrvAllDetail.PrvAllDetailID','','',0,0,0,0,0,''),
    (3304,'SysUserGroupOtherSetItem',98033004,0,0,N'其他权限项 (SysUserGroupOtherSet.aspx)','SysPrvAllItem','','','SysPrvAllItem.PrvAllItemID','','',0,0,0,0,0,'')
SET IDENTITY_INSERT dbo.SysFormList OFF
GO
SET IDENTITY_INSERT dbo.SysDBField ON
INSERT INTO dbo.SysDBField (DBFieldIndex,TableName,FieldName,FieldType,DataType,MstTypeIndex,SubTypeIndex,FieldNameAS) VALUES
    (9833001,'SysPrvControl','PrvControlID',0,5,0,0,'PrvControlID'),
    (9833002,'SysPrvControl','FormListIndex',0,3,0,0,'FormListIndex'),
    (9833003,'SysPrvControl','ControlName',0,2,0,0,'ControlName'),
    (9833004,'SysPrvControl','LockType',0,3,0,0,'LockType'),
    (9833005,'SysPrvControl','ControlDesc',0,2,0,0,'ControlDesc'),
    (9833006,'SysPrvControlItem','PrvControlItemID',0,5,0,0,'PrvControlItemID'),
    (9833007,'SysPrvControlItem','FormListIndex',0,3,0,0,'FormListIndex'),
    (9833008,'SysPrvControlItem','ControlName',0,2,0,0,'ControlName'),
    (9833009,'SysPrvControlItem','ControlDesc',0,2,0,0,'ControlDesc'),
    (9833010,'SysPrvAllDetail','PrvAllDetailID',0,5,0,0,'PrvAllDetailID'),
    (9833011,'SysPrvAllItem','ItemDesc',0,2,0,0,'ItemDesc'),
    (9833012,'SysPrvAllDetail','RelationType',0,3,0,0,'RelationType'),
    (9833013,'SysPrvAllDetail','MyValue',0,2,0,0,'MyValue'),
    (9833014,'SysPrvAllItem','PrvAllItemID',0,5,0,0,'PrvAllItemID')
SET IDENTITY_INSERT dbo.SysDBField OFF
GO
INSERT INTO dbo.SysListDetail (FormListIndex,DBFieldIndex,OrderIndex,Width,SQLOperator,DefaultSet,DeleteFlag,BracketLeft,BracketRight,ConditionType) VALUES
    (3301,9833001,1,0,0,'',0,0,0,0),
    (3301,9833002,2,1000,0,'',0,0,0,0),
    (3301,9833003,3,1800,0,'',0,0,0,0),
    (3301,9833004,4,800,0,'',0,0,0,0),
    (3301,9833005,5,2400,0,'',0,0,0,0),
    (3302,9833006,1,0,0,'',0,0,0,0),
    (3302,9833007,2,1000,0,'',0,0,0,0),
    (3302,9833008,3,1800,0,'',0,0,0,0),
    (3302,9833009,4,2400,0,'',0,0,0,0),
    (3303,9833010,1,0,0,'',0,0,0,0),
    (3303,9833011,2,2400,0,'',0,0,0,0),
    (3303,9833012,3,800,0,'',0,0,0,0),
    (3303,9833013,4,1500,0,'',0,0,0,0),
    (3304,9833014,1,0,0,'',0,0,0,0),
    (3304,9833011,2,2400,0,'',0,0,0,0)
GO
